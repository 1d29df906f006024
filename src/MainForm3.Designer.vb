Partial Class MainForm3
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm3))
        Me.TopMenuStrip = New System.Windows.Forms.MenuStrip
        Me.ProjectMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ActionMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InfoTopMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InfoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LeftPanel = New System.Windows.Forms.Panel
        Me.RightPanel = New System.Windows.Forms.Panel
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.BottomPanel = New System.Windows.Forms.Panel
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.PointerPictureBox = New System.Windows.Forms.PictureBox
        Me.ThumbnailFour = New System.Windows.Forms.PictureBox
        Me.MainPreview = New System.Windows.Forms.PictureBox
        Me.ThumbnailFive = New System.Windows.Forms.PictureBox
        Me.PreviewLarge = New System.Windows.Forms.PictureBox
        Me.ThumbnailSix = New System.Windows.Forms.PictureBox
        Me.ThumbnailThree = New System.Windows.Forms.PictureBox
        Me.ThumbnailSeven = New System.Windows.Forms.PictureBox
        Me.ThumbnailTwo = New System.Windows.Forms.PictureBox
        Me.ThumbnailEight = New System.Windows.Forms.PictureBox
        Me.ThumbnailOne = New System.Windows.Forms.PictureBox
        Me.FlashTimer = New System.Windows.Forms.Timer(Me._components)
        Me.ProjectSaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.ScrollTimer = New System.Windows.Forms.Timer(Me._components)
        Me.ProjectOpenDialog = New System.Windows.Forms.OpenFileDialog
        Me.TextColorDialog = New System.Windows.Forms.ColorDialog
        Me.HighlightColorDialog = New System.Windows.Forms.ColorDialog
        Me.TextFontDialog = New System.Windows.Forms.FontDialog
        Me.BorderColorDialog = New System.Windows.Forms.ColorDialog
        Me.StepTimer = New System.Windows.Forms.Timer(Me._components)
        Me.StatusTextLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.MainStatusStrip = New System.Windows.Forms.StatusStrip
        Me.UiTimer = New System.Windows.Forms.Timer(Me._components)
        Me.PanelMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.PanelContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.PanelMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.PanelMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.SendGroupBox = New System.Windows.Forms.GroupBox
        Me.UpButton = New System.Windows.Forms.Button
        Me.DownButton = New System.Windows.Forms.Button
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.SetButton = New System.Windows.Forms.Button
        Me.InfoLabel2 = New System.Windows.Forms.Label
        Me.InfoLabel3 = New System.Windows.Forms.Label
        Me.StopButton = New System.Windows.Forms.Button
        Me.ConnectButton = New System.Windows.Forms.Button
        Me.PortGroupBox = New System.Windows.Forms.GroupBox
        Me.PortListBox = New System.Windows.Forms.ListBox
        Me.SendButton = New System.Windows.Forms.Button
        Me.NumberComboBox = New System.Windows.Forms.ComboBox
        Me.NumberLabel = New System.Windows.Forms.Label
        Me.SendProgress = New System.Windows.Forms.ProgressBar
        Me.WaitLabel = New System.Windows.Forms.Label
        Me.SelectButton = New System.Windows.Forms.Button
        Me.FileLabel = New System.Windows.Forms.Label
        Me.FileTextBox = New System.Windows.Forms.TextBox
        Me.ListPageGroupBox = New System.Windows.Forms.GroupBox
        Me.HeaderGroup = New System.Windows.Forms.GroupBox
        Me.LimitLabel = New System.Windows.Forms.Label
        Me.RetrySpin = New System.Windows.Forms.NumericUpDown
        Me.RetryLabel = New System.Windows.Forms.Label
        Me.TimeoutSpin = New System.Windows.Forms.NumericUpDown
        Me.TimeoutLabel = New System.Windows.Forms.Label
        Me.CountSpin = New System.Windows.Forms.NumericUpDown
        Me.CountLabel = New System.Windows.Forms.Label
        Me.LimitSpin = New System.Windows.Forms.NumericUpDown
        Me.SideGroup = New System.Windows.Forms.GroupBox
        Me.HelpButton = New System.Windows.Forms.Button
        Me.ScanButton = New System.Windows.Forms.Button
        Me.CancelButton2 = New System.Windows.Forms.Button
        Me.VerboseCheck = New System.Windows.Forms.CheckBox
        Me.BrowseButton2 = New System.Windows.Forms.Button
        Me.ResetButton = New System.Windows.Forms.Button
        Me.ToolsGroup = New System.Windows.Forms.GroupBox
        Me.AutoSaveCheck = New System.Windows.Forms.CheckBox
        Me.ZoomLabel = New System.Windows.Forms.Label
        Me.ZoomTrack = New System.Windows.Forms.TrackBar
        Me.IndexLabel = New System.Windows.Forms.Label
        Me.SubmitButton = New System.Windows.Forms.Button
        Me.SizeComboBox = New System.Windows.Forms.ComboBox
        Me.LoopCheckBox = New System.Windows.Forms.CheckBox
        Me.AddButton = New System.Windows.Forms.Button
        Me.DurationLabel = New System.Windows.Forms.Label
        Me.ApplyButton2 = New System.Windows.Forms.Button
        Me.ItemsListBox = New System.Windows.Forms.ListBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.SizeCaptionLabel = New System.Windows.Forms.Label
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.TreeGroupBox = New System.Windows.Forms.GroupBox
        Me.ContentTree = New System.Windows.Forms.TreeView
        Me.IconList = New System.Windows.Forms.ImageList(Me._components)
        Me.FillColorDialog = New System.Windows.Forms.ColorDialog
        Me.LineColorDialog = New System.Windows.Forms.ColorDialog
        Me.ShadowColorDialog = New System.Windows.Forms.ColorDialog
        Me.BlinkTimer = New System.Windows.Forms.Timer(Me._components)
        Me.LabelFontDialog = New System.Windows.Forms.FontDialog
        Me.WaitTimer = New System.Windows.Forms.Timer(Me._components)
        Me.BackColorGroupBox = New System.Windows.Forms.GroupBox
        Me.BackColorBox = New System.Windows.Forms.PictureBox
        Me.BackColorButton = New System.Windows.Forms.Button
        Me.EffectColorDialog = New System.Windows.Forms.ColorDialog
        Me.ImageOpenDialog = New System.Windows.Forms.OpenFileDialog
        Me.EffectGroupBox = New System.Windows.Forms.GroupBox
        Me.BackgroundGroupBox = New System.Windows.Forms.GroupBox
        Me.BackgroundComboBox = New System.Windows.Forms.ComboBox
        Me.BackgroundRadio3 = New System.Windows.Forms.RadioButton
        Me.BackgroundBrowseButton = New System.Windows.Forms.Button
        Me.BackgroundPathTextBox = New System.Windows.Forms.TextBox
        Me.BackgroundRadio2 = New System.Windows.Forms.RadioButton
        Me.BackgroundRadio1 = New System.Windows.Forms.RadioButton
        Me.BackgroundColorGroupBox = New System.Windows.Forms.GroupBox
        Me.BackgroundColorBox = New System.Windows.Forms.PictureBox
        Me.BackgroundColorButton = New System.Windows.Forms.Button
        Me.SpeedGroupBox = New System.Windows.Forms.GroupBox
        Me.SpeedValueLabel = New System.Windows.Forms.Label
        Me.SpeedUnitLabel = New System.Windows.Forms.Label
        Me.SpeedTrack = New System.Windows.Forms.TrackBar
        Me.VariableSpeedRadio = New System.Windows.Forms.RadioButton
        Me.FixedSpeedRadio = New System.Windows.Forms.RadioButton
        Me.SpeedScheduleGroupBox = New System.Windows.Forms.GroupBox
        Me.ScheduleValueLabel3 = New System.Windows.Forms.Label
        Me.ScheduleUnitLabel3 = New System.Windows.Forms.Label
        Me.ScheduleValueLabel2 = New System.Windows.Forms.Label
        Me.ScheduleUnitLabel2 = New System.Windows.Forms.Label
        Me.ScheduleValueLabel1 = New System.Windows.Forms.Label
        Me.ScheduleUnitLabel1 = New System.Windows.Forms.Label
        Me.ScheduleCheck1 = New System.Windows.Forms.CheckBox
        Me.ScheduleTime3 = New System.Windows.Forms.DateTimePicker
        Me.ScheduleSpeed1 = New System.Windows.Forms.TrackBar
        Me.ScheduleTime2 = New System.Windows.Forms.DateTimePicker
        Me.ScheduleSpeed2 = New System.Windows.Forms.TrackBar
        Me.ScheduleTime1 = New System.Windows.Forms.DateTimePicker
        Me.ScheduleSpeed3 = New System.Windows.Forms.TrackBar
        Me.ScheduleCheck3 = New System.Windows.Forms.CheckBox
        Me.ScheduleCheck2 = New System.Windows.Forms.CheckBox
        Me.TimingGroupBox = New System.Windows.Forms.GroupBox
        Me.OptionRadio = New System.Windows.Forms.RadioButton
        Me.AltOptionRadio = New System.Windows.Forms.RadioButton
        Me.GroupMain = New System.Windows.Forms.GroupBox
        Me.DatePicker = New System.Windows.Forms.DateTimePicker
        Me.PeriodEnd3 = New System.Windows.Forms.DateTimePicker
        Me.PeriodStart3 = New System.Windows.Forms.DateTimePicker
        Me.PeriodEnd2 = New System.Windows.Forms.DateTimePicker
        Me.PeriodStart2 = New System.Windows.Forms.DateTimePicker
        Me.PeriodEnd1 = New System.Windows.Forms.DateTimePicker
        Me.PeriodStart1 = New System.Windows.Forms.DateTimePicker
        Me.PeriodCheck3 = New System.Windows.Forms.CheckBox
        Me.PeriodCheck2 = New System.Windows.Forms.CheckBox
        Me.PeriodEndLabel = New System.Windows.Forms.Label
        Me.PeriodStartLabel = New System.Windows.Forms.Label
        Me.PeriodCheck1 = New System.Windows.Forms.CheckBox
        Me.DaysGroupBox = New System.Windows.Forms.GroupBox
        Me.DayCheck1 = New System.Windows.Forms.CheckBox
        Me.DayCheck7 = New System.Windows.Forms.CheckBox
        Me.DayCheck2 = New System.Windows.Forms.CheckBox
        Me.DayCheck6 = New System.Windows.Forms.CheckBox
        Me.DayCheck3 = New System.Windows.Forms.CheckBox
        Me.DayCheck5 = New System.Windows.Forms.CheckBox
        Me.DayCheck4 = New System.Windows.Forms.CheckBox
        Me.SourceGroupBox = New System.Windows.Forms.GroupBox
        Me.ModeComboBox2 = New System.Windows.Forms.ComboBox
        Me.ThemeComboBox = New System.Windows.Forms.ComboBox
        Me.SpareTabPage = New System.Windows.Forms.TabPage
        Me.EffectTimer1 = New System.Windows.Forms.Timer(Me._components)
        Me.PreviewColorDialog = New System.Windows.Forms.ColorDialog
        Me.FontFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.EffectTimer2 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer3 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer4 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer5 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer6 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer7 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer8 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer9 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer10 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer11 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer12 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer13 = New System.Windows.Forms.Timer(Me._components)
        Me.EffectTimer14 = New System.Windows.Forms.Timer(Me._components)
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip
        Me.OpenToolButton = New System.Windows.Forms.ToolStripButton
        Me.SaveToolButton = New System.Windows.Forms.ToolStripButton
        Me.NewToolButton = New System.Windows.Forms.ToolStripButton
        Me.DeleteToolButton = New System.Windows.Forms.ToolStripButton
        Me.ToolbarButton = New System.Windows.Forms.ToolStripButton
        Me.SendToolButton = New System.Windows.Forms.ToolStripButton
        Me.ToolbarSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.PlayToolButton = New System.Windows.Forms.ToolStripButton
        Me.StopToolButton = New System.Windows.Forms.ToolStripButton
        Me.RefreshToolButton = New System.Windows.Forms.ToolStripButton
        Me.FileOpenDialog = New System.Windows.Forms.OpenFileDialog
        Me.TreeContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ListContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.CopyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.ExitMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me._components)
        Me.PreviewGroupBox = New System.Windows.Forms.GroupBox
        Me.PathGroup = New System.Windows.Forms.GroupBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.WidthNumeric2 = New System.Windows.Forms.NumericUpDown
        Me.ApplyButton3 = New System.Windows.Forms.Button
        Me.ProfileCombo = New System.Windows.Forms.ComboBox
        Me.StatusLabel4 = New System.Windows.Forms.Label
        Me.CaptionLabel = New System.Windows.Forms.Label
        Me.WidthSpin = New System.Windows.Forms.NumericUpDown
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox
        Me.FooterGroupBox = New System.Windows.Forms.GroupBox
        Me.MarksCheckBox = New System.Windows.Forms.CheckBox
        Me.FontComboBox = New System.Windows.Forms.ComboBox
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.DismissButton = New System.Windows.Forms.Button
        Me.SwatchOne = New System.Windows.Forms.PictureBox
        Me.SwatchThree = New System.Windows.Forms.PictureBox
        Me.SwatchTwo = New System.Windows.Forms.PictureBox
        Me.SizeLabel = New System.Windows.Forms.Label
        Me.HintLabel2 = New System.Windows.Forms.Label
        Me.NoteLabel2 = New System.Windows.Forms.Label
        Me.SwatchFour = New System.Windows.Forms.PictureBox
        Me.HeightNumeric = New System.Windows.Forms.NumericUpDown
        Me.OffsetXNumeric = New System.Windows.Forms.NumericUpDown
        Me.OffsetYNumeric = New System.Windows.Forms.NumericUpDown
        Me.ModeComboBox = New System.Windows.Forms.ComboBox
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox
        Me.WidthNumeric = New System.Windows.Forms.NumericUpDown
        Me.SettingsGroupBox = New System.Windows.Forms.GroupBox
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.HeightNumeric2 = New System.Windows.Forms.NumericUpDown
        Me.HeightLabel = New System.Windows.Forms.Label
        Me.DepthNumeric = New System.Windows.Forms.NumericUpDown
        Me.DepthLabel = New System.Windows.Forms.Label
        Me.FormatComboBox = New System.Windows.Forms.ComboBox
        Me.ThumbnailPictureBox = New System.Windows.Forms.PictureBox
        Me.ShowBordersCheckBox = New System.Windows.Forms.CheckBox
        Me.PrimaryRadio = New System.Windows.Forms.RadioButton
        Me.SecondaryRadio = New System.Windows.Forms.RadioButton
        Me.CountNumeric = New System.Windows.Forms.NumericUpDown
        Me.CountGroupBox = New System.Windows.Forms.GroupBox
        Me.NoteLabel = New System.Windows.Forms.Label
        Me.HintLabel = New System.Windows.Forms.Label
        Me.OffsetNumeric = New System.Windows.Forms.NumericUpDown
        Me.OffsetLabel = New System.Windows.Forms.Label
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.ExportRadio = New System.Windows.Forms.RadioButton
        Me.ImportRadio = New System.Windows.Forms.RadioButton
        Me.PathTextBox = New System.Windows.Forms.TextBox
        Me.ConfirmCheckBox = New System.Windows.Forms.CheckBox
        Me.LimitNumeric = New System.Windows.Forms.NumericUpDown
        Me.OutputGroupBox = New System.Windows.Forms.GroupBox
        Me.StyleComboBox = New System.Windows.Forms.ComboBox
        Me.OutputLabel = New System.Windows.Forms.Label
        Me.StatusLabel3 = New System.Windows.Forms.Label
        Me.RetryNumeric = New System.Windows.Forms.NumericUpDown
        Me.IconPictureBox = New System.Windows.Forms.PictureBox
        Me.VerifyCheckBox = New System.Windows.Forms.CheckBox
        Me.TimeoutNumeric = New System.Windows.Forms.NumericUpDown
        Me.EncodingComboBox = New System.Windows.Forms.ComboBox
        Me.CompressCheckBox = New System.Windows.Forms.CheckBox
        Me.AutoSaveCheckBox = New System.Windows.Forms.CheckBox
        Me.AdvancedGroupBox = New System.Windows.Forms.GroupBox
        Me.InvertCheckBox = New System.Windows.Forms.CheckBox
        Me.AdvancedLabel = New System.Windows.Forms.Label
        Me.ThreadsNumeric = New System.Windows.Forms.NumericUpDown
        Me.ThreadsLabel = New System.Windows.Forms.Label
        Me.ScaleLabel = New System.Windows.Forms.Label
        Me.ScaleNumeric = New System.Windows.Forms.NumericUpDown
        Me.ProfileComboBox = New System.Windows.Forms.ComboBox
        Me.ColorPictureBox = New System.Windows.Forms.PictureBox
        Me.BackupCheckBox = New System.Windows.Forms.CheckBox
        Me.BackupCountNumeric = New System.Windows.Forms.NumericUpDown
        Me.ShowGridCheckBox = New System.Windows.Forms.CheckBox
        Me.LoggingCheckBox = New System.Windows.Forms.CheckBox
        Me.EnableCheckBox = New System.Windows.Forms.CheckBox
        Me.EnableCheck = New System.Windows.Forms.CheckBox
        Me.CountGroup = New System.Windows.Forms.GroupBox
        Me.PrefixLabel = New System.Windows.Forms.Label
        Me.PrefixSpin = New System.Windows.Forms.NumericUpDown
        Me.SuffixLabel = New System.Windows.Forms.Label
        Me.SuffixSpin = New System.Windows.Forms.NumericUpDown
        Me.ThresholdLabel = New System.Windows.Forms.Label
        Me.ThresholdSpin = New System.Windows.Forms.NumericUpDown
        Me.PathLabel = New System.Windows.Forms.Label
        Me.PathSpin = New System.Windows.Forms.NumericUpDown
        Me.RefreshTimer2 = New System.Windows.Forms.Timer(Me._components)
        Me.ForegroundColorDialog = New System.Windows.Forms.ColorDialog
        Me.BackgroundColorDialog = New System.Windows.Forms.ColorDialog
        Me.AnimationTimer = New System.Windows.Forms.Timer(Me._components)
        Me.PollTimer = New System.Windows.Forms.Timer(Me._components)
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.AutoRefreshTimer = New System.Windows.Forms.Timer(Me._components)
        Me.TransferGroupBox = New System.Windows.Forms.GroupBox
        Me.RetryTimer = New System.Windows.Forms.Timer(Me._components)
        Me.LoadProgress = New System.Windows.Forms.ProgressBar
        Me.MainSplitter = New System.Windows.Forms.SplitContainer
        Me.SideSplitter = New System.Windows.Forms.SplitContainer
        Me.FooterPanel = New System.Windows.Forms.Panel
        Me.BackupCheck = New System.Windows.Forms.CheckBox
        Me.PollTimer2 = New System.Windows.Forms.Timer(Me._components)
        Me.AutoTimer = New System.Windows.Forms.Timer(Me._components)
        Me.DelayTimer = New System.Windows.Forms.Timer(Me._components)
        Me.ExportDialog = New System.Windows.Forms.SaveFileDialog
        Me.ImportDialog = New System.Windows.Forms.OpenFileDialog
        Me.StatusTimer = New System.Windows.Forms.Timer(Me._components)
        Me.SettingsDialog = New System.Windows.Forms.OpenFileDialog
        Me.ScanDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.TopMenuStrip.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        CType(Me.PointerPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailFour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailFive, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PreviewLarge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailSix, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailThree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailSeven, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailTwo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailEight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailOne, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainStatusStrip.SuspendLayout()
        Me.PanelContextMenu.SuspendLayout()
        Me.SendGroupBox.SuspendLayout()
        Me.PortGroupBox.SuspendLayout()
        Me.ListPageGroupBox.SuspendLayout()
        Me.HeaderGroup.SuspendLayout()
        CType(Me.RetrySpin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimeoutSpin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CountSpin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LimitSpin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SideGroup.SuspendLayout()
        Me.ToolsGroup.SuspendLayout()
        CType(Me.ZoomTrack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TreeGroupBox.SuspendLayout()
        Me.BackColorGroupBox.SuspendLayout()
        CType(Me.BackColorBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EffectGroupBox.SuspendLayout()
        Me.BackgroundGroupBox.SuspendLayout()
        Me.BackgroundColorGroupBox.SuspendLayout()
        CType(Me.BackgroundColorBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SpeedGroupBox.SuspendLayout()
        CType(Me.SpeedTrack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SpeedScheduleGroupBox.SuspendLayout()
        CType(Me.ScheduleSpeed1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScheduleSpeed2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScheduleSpeed3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TimingGroupBox.SuspendLayout()
        Me.GroupMain.SuspendLayout()
        Me.DaysGroupBox.SuspendLayout()
        Me.SourceGroupBox.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.TreeContextMenu.SuspendLayout()
        Me.ListContextMenu.SuspendLayout()
        Me.ImageContextMenu.SuspendLayout()
        Me.PreviewGroupBox.SuspendLayout()
        Me.PathGroup.SuspendLayout()
        CType(Me.WidthNumeric2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WidthSpin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OptionsGroupBox.SuspendLayout()
        Me.FooterGroupBox.SuspendLayout()
        CType(Me.SwatchOne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwatchThree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwatchTwo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwatchFour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeightNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetXNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetYNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WidthNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SettingsGroupBox.SuspendLayout()
        CType(Me.HeightNumeric2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DepthNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThumbnailPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CountNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CountGroupBox.SuspendLayout()
        CType(Me.OffsetNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LimitNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OutputGroupBox.SuspendLayout()
        CType(Me.RetryNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimeoutNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AdvancedGroupBox.SuspendLayout()
        CType(Me.ThreadsNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScaleNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackupCountNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CountGroup.SuspendLayout()
        CType(Me.PrefixSpin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SuffixSpin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThresholdSpin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PathSpin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TransferGroupBox.SuspendLayout()
        Me.MainSplitter.Panel1.SuspendLayout()
        Me.MainSplitter.Panel2.SuspendLayout()
        Me.MainSplitter.SuspendLayout()
        Me.SideSplitter.Panel1.SuspendLayout()
        Me.SideSplitter.Panel2.SuspendLayout()
        Me.SideSplitter.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopMenuStrip
        '
        Me.TopMenuStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TopMenuStrip.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.TopMenuStrip.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.TopMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProjectMenuItem, Me.ToolsMenuItem, Me.ExitMenuItem2, Me.InfoTopMenuItem})
        Me.TopMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.TopMenuStrip.Name = SettingKeys.bem("rZQJlKMVO" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.TopMenuStrip.Padding = New System.Windows.Forms.Padding(6, 3, 0, 3)
        Me.TopMenuStrip.Size = New System.Drawing.Size(1259, 25)
        Me.TopMenuStrip.TabIndex = 32
        Me.TopMenuStrip.Text = SettingKeys.bem("rZQJlKMVO" & Global.Microsoft.VisualBasic.ChrW(14))
        '
        'ProjectMenuItem
        '
        Me.ProjectMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewMenuItem, Me.FileMenuItem, Me.ViewMenuItem, Me.EditMenuItem})
        Me.ProjectMenuItem.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectMenuItem.Name = SettingKeys.bem("")
        Me.ProjectMenuItem.Size = New System.Drawing.Size(40, 19)
        Me.ProjectMenuItem.Text = SettingKeys.bem("")
        '
        'NewMenuItem
        '
        Me.NewMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("|SkPPSlKMVOrZQJvKZR" & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.NewMenuItem.Name = SettingKeys.bem("|SkPPSlKMVOrZQJvKZR")
        Me.NewMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.NewMenuItem.Text = SettingKeys.bem("")
        '
        'FileMenuItem
        '
        Me.FileMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.FileMenuItem.Name = SettingKeys.bem("")
        Me.FileMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.FileMenuItem.Text = SettingKeys.bem("")
        '
        'ViewMenuItem
        '
        Me.ViewMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.ViewMenuItem.Name = SettingKeys.bem("")
        Me.ViewMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.ViewMenuItem.Text = SettingKeys.bem("")
        '
        'EditMenuItem
        '
        Me.EditMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.EditMenuItem.Name = SettingKeys.bem("ç" & Global.Microsoft.VisualBasic.ChrW(145) & "ç" & Global.Microsoft.VisualBasic.ChrW(152) & "ç" & Global.Microsoft.VisualBasic.ChrW(142) & "ç" & Global.Microsoft.VisualBasic.ChrW(147) & "kPPSlKMVOrZQJvKZR")
        Me.EditMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.EditMenuItem.Text = SettingKeys.bem("")
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActionMenuItem, Me.OptionsMenuItem})
        Me.ToolsMenuItem.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolsMenuItem.Name = SettingKeys.bem("lZKKVQXkPPSlKMVOrZQJvKZR")
        Me.ToolsMenuItem.Size = New System.Drawing.Size(59, 19)
        Me.ToolsMenuItem.Text = SettingKeys.bem("")
        '
        'ActionMenuItem
        '
        Me.ActionMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.ActionMenuItem.Name = SettingKeys.bem("æºç" & Global.Microsoft.VisualBasic.ChrW(152) & "å§æ·æ»kPPSlKMVOrZQJvKZR")
        Me.ActionMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.ActionMenuItem.Text = SettingKeys.bem("")
        '
        'OptionsMenuItem
        '
        Me.OptionsMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.OptionsMenuItem.Name = SettingKeys.bem("")
        Me.OptionsMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.OptionsMenuItem.Text = SettingKeys.bem("")
        '
        'ExitMenuItem2
        '
        Me.ExitMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutMenuItem})
        Me.ExitMenuItem2.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExitMenuItem2.Name = SettingKeys.bem("ç" & Global.Microsoft.VisualBasic.ChrW(141) & "ç" & Global.Microsoft.VisualBasic.ChrW(151) & "ç" & Global.Microsoft.VisualBasic.ChrW(152) & "æ¹kPPSlKMVOrZQJvKZR")
        Me.ExitMenuItem2.Size = New System.Drawing.Size(38, 19)
        Me.ExitMenuItem2.Text = SettingKeys.bem("")
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Name = SettingKeys.bem("æ¾ç" & Global.Microsoft.VisualBasic.ChrW(152) & "ç" & Global.Microsoft.VisualBasic.ChrW(142) & "ç" & Global.Microsoft.VisualBasic.ChrW(140) & "ä³kPPSlKMVOrZQJvKZR")
        Me.AboutMenuItem.Size = New System.Drawing.Size(111, 22)
        Me.AboutMenuItem.Text = SettingKeys.bem("")
        '
        'InfoTopMenuItem
        '
        Me.InfoTopMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InfoMenuItem})
        Me.InfoTopMenuItem.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoTopMenuItem.Name = SettingKeys.bem("wZSOkPPSlKMVOrZQJvKZR")
        Me.InfoTopMenuItem.Size = New System.Drawing.Size(44, 19)
        Me.InfoTopMenuItem.Text = SettingKeys.bem("")
        '
        'InfoMenuItem
        '
        Me.InfoMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("{ZIV\kPPSlKMVOrZQJvKZR" & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.InfoMenuItem.Name = SettingKeys.bem("{ZIV\kPPSlKMVOrZQJvKZR")
        Me.InfoMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.InfoMenuItem.Text = SettingKeys.bem("")
        '
        'LeftPanel
        '
        Me.LeftPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.LeftPanel.Location = New System.Drawing.Point(592, 123)
        Me.LeftPanel.Name = SettingKeys.bem("o^QZS" & Global.Microsoft.VisualBasic.ChrW(11))
        Me.LeftPanel.Size = New System.Drawing.Size(27, 133)
        Me.LeftPanel.TabIndex = 12
        Me.LeftPanel.Visible = False
        '
        'RightPanel
        '
        Me.RightPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.RightPanel.Location = New System.Drawing.Point(1016, 123)
        Me.RightPanel.Name = SettingKeys.bem("o^QZS" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.RightPanel.Size = New System.Drawing.Size(28, 133)
        Me.RightPanel.TabIndex = 11
        Me.RightPanel.Visible = False
        '
        'TopPanel
        '
        Me.TopPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.TopPanel.Location = New System.Drawing.Point(711, 279)
        Me.TopPanel.Name = SettingKeys.bem("o^QZS" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.TopPanel.Size = New System.Drawing.Size(207, 26)
        Me.TopPanel.TabIndex = 10
        Me.TopPanel.Visible = False
        '
        'BottomPanel
        '
        Me.BottomPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.BottomPanel.Location = New System.Drawing.Point(711, 68)
        Me.BottomPanel.Name = SettingKeys.bem("o^QZS" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.BottomPanel.Size = New System.Drawing.Size(207, 29)
        Me.BottomPanel.TabIndex = 9
        Me.BottomPanel.Visible = False
        '
        'ContentPanel
        '
        Me.ContentPanel.BackColor = System.Drawing.Color.Black
        Me.ContentPanel.Controls.Add(Me.PointerPictureBox)
        Me.ContentPanel.Controls.Add(Me.ThumbnailFour)
        Me.ContentPanel.Controls.Add(Me.MainPreview)
        Me.ContentPanel.Controls.Add(Me.ThumbnailFive)
        Me.ContentPanel.Controls.Add(Me.PreviewLarge)
        Me.ContentPanel.Controls.Add(Me.ThumbnailSix)
        Me.ContentPanel.Controls.Add(Me.ThumbnailThree)
        Me.ContentPanel.Controls.Add(Me.ThumbnailSeven)
        Me.ContentPanel.Controls.Add(Me.ThumbnailTwo)
        Me.ContentPanel.Controls.Add(Me.ThumbnailEight)
        Me.ContentPanel.Controls.Add(Me.ThumbnailOne)
        Me.ContentPanel.Location = New System.Drawing.Point(645, 123)
        Me.ContentPanel.Name = SettingKeys.bem("o^QZS" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.ContentPanel.Size = New System.Drawing.Size(351, 133)
        Me.ContentPanel.TabIndex = 8
        '
        'PointerPictureBox
        '
        Me.PointerPictureBox.BackColor = System.Drawing.Color.Black
        Me.PointerPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.PointerPictureBox.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.PointerPictureBox.Size = New System.Drawing.Size(27, 39)
        Me.PointerPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PointerPictureBox.TabIndex = 14
        Me.PointerPictureBox.TabStop = False
        '
        'ThumbnailFour
        '
        Me.ThumbnailFour.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ThumbnailFour.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ThumbnailFour.Location = New System.Drawing.Point(279, 68)
        Me.ThumbnailFour.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.ThumbnailFour.Size = New System.Drawing.Size(47, 54)
        Me.ThumbnailFour.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ThumbnailFour.TabIndex = 13
        Me.ThumbnailFour.TabStop = False
        Me.ThumbnailFour.Visible = False
        '
        'MainPreview
        '
        Me.MainPreview.BackColor = System.Drawing.Color.Black
        Me.MainPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainPreview.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MainPreview.Location = New System.Drawing.Point(15, 6)
        Me.MainPreview.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.MainPreview.Size = New System.Drawing.Size(47, 57)
        Me.MainPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.MainPreview.TabIndex = 4
        Me.MainPreview.TabStop = False
        Me.MainPreview.Tag = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(15))
        Me.MainPreview.Visible = False
        '
        'ThumbnailFive
        '
        Me.ThumbnailFive.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ThumbnailFive.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ThumbnailFive.Location = New System.Drawing.Point(207, 68)
        Me.ThumbnailFive.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(6))
        Me.ThumbnailFive.Size = New System.Drawing.Size(47, 57)
        Me.ThumbnailFive.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ThumbnailFive.TabIndex = 12
        Me.ThumbnailFive.TabStop = False
        Me.ThumbnailFive.Visible = False
        '
        'PreviewLarge
        '
        Me.PreviewLarge.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewLarge.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PreviewLarge.Location = New System.Drawing.Point(81, 6)
        Me.PreviewLarge.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.PreviewLarge.Size = New System.Drawing.Size(47, 57)
        Me.PreviewLarge.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PreviewLarge.TabIndex = 5
        Me.PreviewLarge.TabStop = False
        Me.PreviewLarge.Tag = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.PreviewLarge.Visible = False
        '
        'ThumbnailSix
        '
        Me.ThumbnailSix.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ThumbnailSix.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ThumbnailSix.Location = New System.Drawing.Point(138, 65)
        Me.ThumbnailSix.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(7))
        Me.ThumbnailSix.Size = New System.Drawing.Size(47, 57)
        Me.ThumbnailSix.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ThumbnailSix.TabIndex = 11
        Me.ThumbnailSix.TabStop = False
        Me.ThumbnailSix.Visible = False
        '
        'ThumbnailThree
        '
        Me.ThumbnailThree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ThumbnailThree.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ThumbnailThree.Location = New System.Drawing.Point(138, 6)
        Me.ThumbnailThree.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.ThumbnailThree.Size = New System.Drawing.Size(47, 57)
        Me.ThumbnailThree.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ThumbnailThree.TabIndex = 6
        Me.ThumbnailThree.TabStop = False
        Me.ThumbnailThree.Visible = False
        '
        'ThumbnailSeven
        '
        Me.ThumbnailSeven.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ThumbnailSeven.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ThumbnailSeven.Location = New System.Drawing.Point(81, 65)
        Me.ThumbnailSeven.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(8))
        Me.ThumbnailSeven.Size = New System.Drawing.Size(47, 60)
        Me.ThumbnailSeven.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ThumbnailSeven.TabIndex = 10
        Me.ThumbnailSeven.TabStop = False
        Me.ThumbnailSeven.Visible = False
        '
        'ThumbnailTwo
        '
        Me.ThumbnailTwo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ThumbnailTwo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ThumbnailTwo.Location = New System.Drawing.Point(207, 6)
        Me.ThumbnailTwo.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.ThumbnailTwo.Size = New System.Drawing.Size(47, 57)
        Me.ThumbnailTwo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ThumbnailTwo.TabIndex = 7
        Me.ThumbnailTwo.TabStop = False
        Me.ThumbnailTwo.Visible = False
        '
        'ThumbnailEight
        '
        Me.ThumbnailEight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ThumbnailEight.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ThumbnailEight.Location = New System.Drawing.Point(15, 65)
        Me.ThumbnailEight.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.ThumbnailEight.Size = New System.Drawing.Size(47, 57)
        Me.ThumbnailEight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ThumbnailEight.TabIndex = 9
        Me.ThumbnailEight.TabStop = False
        Me.ThumbnailEight.Visible = False
        '
        'ThumbnailOne
        '
        Me.ThumbnailOne.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ThumbnailOne.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ThumbnailOne.Location = New System.Drawing.Point(279, 6)
        Me.ThumbnailOne.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.ThumbnailOne.Size = New System.Drawing.Size(47, 57)
        Me.ThumbnailOne.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ThumbnailOne.TabIndex = 8
        Me.ThumbnailOne.TabStop = False
        Me.ThumbnailOne.Visible = False
        '
        'FlashTimer
        '
        Me.FlashTimer.Interval = 50
        '
        'ScrollTimer
        '
        Me.ScrollTimer.Interval = 1
        '
        'TextColorDialog
        '
        Me.TextColorDialog.Color = System.Drawing.Color.Blue
        '
        'HighlightColorDialog
        '
        Me.HighlightColorDialog.Color = System.Drawing.Color.Red
        '
        'TextFontDialog
        '
        Me.TextFontDialog.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'StepTimer
        '
        Me.StepTimer.Interval = 1
        '
        'StatusTextLabel
        '
        Me.StatusTextLabel.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusTextLabel.Name = SettingKeys.bem("kPPSlKMVOlK^KJLs^]ZS" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.StatusTextLabel.Size = New System.Drawing.Size(0, 17)
        '
        'MainStatusStrip
        '
        Me.MainStatusStrip.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.MainStatusStrip.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.MainStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusTextLabel})
        Me.MainStatusStrip.Location = New System.Drawing.Point(0, 725)
        Me.MainStatusStrip.Name = SettingKeys.bem("lK^KJLlKMVO" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.MainStatusStrip.Padding = New System.Windows.Forms.Padding(3, 0, 15, 0)
        Me.MainStatusStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MainStatusStrip.Size = New System.Drawing.Size(1259, 22)
        Me.MainStatusStrip.TabIndex = 35
        Me.MainStatusStrip.Text = SettingKeys.bem("HZS\PR")
        '
        'UiTimer
        '
        Me.UiTimer.Enabled = True
        Me.UiTimer.Interval = 50
        '
        'PanelMenuItem3
        '
        Me.PanelMenuItem3.Name = SettingKeys.bem("kPPSlKMVOrZQJvKZR" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.PanelMenuItem3.Size = New System.Drawing.Size(183, 22)
        Me.PanelMenuItem3.Text = SettingKeys.bem("kPPSlKMVOrZQJvKZR" & Global.Microsoft.VisualBasic.ChrW(14))
        '
        'PanelContextMenu
        '
        Me.PanelContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PanelMenuItem1, Me.PanelMenuItem2, Me.PanelMenuItem3})
        Me.PanelContextMenu.Name = SettingKeys.bem("^[")
        Me.PanelContextMenu.Size = New System.Drawing.Size(184, 70)
        '
        'PanelMenuItem1
        '
        Me.PanelMenuItem1.Name = SettingKeys.bem("")
        Me.PanelMenuItem1.Size = New System.Drawing.Size(183, 22)
        Me.PanelMenuItem1.Text = SettingKeys.bem("kPPSlKMVOrZQJvKZR" & Global.Microsoft.VisualBasic.ChrW(14))
        '
        'PanelMenuItem2
        '
        Me.PanelMenuItem2.Name = SettingKeys.bem("")
        Me.PanelMenuItem2.Size = New System.Drawing.Size(183, 22)
        Me.PanelMenuItem2.Text = SettingKeys.bem("kPPSlKMVOrZQJvKZR" & Global.Microsoft.VisualBasic.ChrW(14))
        '
        'SendGroupBox
        '
        Me.SendGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.SendGroupBox.Controls.Add(Me.UpButton)
        Me.SendGroupBox.Controls.Add(Me.DownButton)
        Me.SendGroupBox.Controls.Add(Me.StatusLabel)
        Me.SendGroupBox.Controls.Add(Me.SetButton)
        Me.SendGroupBox.Controls.Add(Me.InfoLabel2)
        Me.SendGroupBox.Controls.Add(Me.InfoLabel3)
        Me.SendGroupBox.Controls.Add(Me.StopButton)
        Me.SendGroupBox.Controls.Add(Me.ConnectButton)
        Me.SendGroupBox.Controls.Add(Me.PortGroupBox)
        Me.SendGroupBox.Controls.Add(Me.SendButton)
        Me.SendGroupBox.Controls.Add(Me.NumberComboBox)
        Me.SendGroupBox.Controls.Add(Me.NumberLabel)
        Me.SendGroupBox.Enabled = False
        Me.SendGroupBox.Location = New System.Drawing.Point(120, 16)
        Me.SendGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(6))
        Me.SendGroupBox.Size = New System.Drawing.Size(378, 205)
        Me.SendGroupBox.TabIndex = 29
        Me.SendGroupBox.TabStop = False
        '
        'UpButton
        '
        Me.UpButton.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.UpButton.Location = New System.Drawing.Point(318, 127)
        Me.UpButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.UpButton.Size = New System.Drawing.Size(27, 26)
        Me.UpButton.TabIndex = 28
        Me.UpButton.UseVisualStyleBackColor = True
        '
        'DownButton
        '
        Me.DownButton.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.DownButton.Location = New System.Drawing.Point(318, 78)
        Me.DownButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.DownButton.Size = New System.Drawing.Size(27, 26)
        Me.DownButton.TabIndex = 27
        Me.DownButton.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.BackColor = System.Drawing.Color.Transparent
        Me.StatusLabel.Location = New System.Drawing.Point(21, 146)
        Me.StatusLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(6))
        Me.StatusLabel.Size = New System.Drawing.Size(57, 13)
        Me.StatusLabel.TabIndex = 26
        Me.StatusLabel.Text = SettingKeys.bem("")
        '
        'SetButton
        '
        Me.SetButton.Location = New System.Drawing.Point(123, 68)
        Me.SetButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(8))
        Me.SetButton.Size = New System.Drawing.Size(45, 23)
        Me.SetButton.TabIndex = 25
        Me.SetButton.Text = SettingKeys.bem("")
        Me.SetButton.UseVisualStyleBackColor = True
        '
        'InfoLabel2
        '
        Me.InfoLabel2.AutoSize = True
        Me.InfoLabel2.BackColor = System.Drawing.Color.Transparent
        Me.InfoLabel2.Location = New System.Drawing.Point(21, 166)
        Me.InfoLabel2.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(7))
        Me.InfoLabel2.Size = New System.Drawing.Size(67, 13)
        Me.InfoLabel2.TabIndex = 24
        Me.InfoLabel2.Text = SettingKeys.bem("")
        '
        'InfoLabel3
        '
        Me.InfoLabel3.AutoSize = True
        Me.InfoLabel3.BackColor = System.Drawing.Color.Transparent
        Me.InfoLabel3.Location = New System.Drawing.Point(21, 188)
        Me.InfoLabel3.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(8))
        Me.InfoLabel3.Size = New System.Drawing.Size(62, 13)
        Me.InfoLabel3.TabIndex = 23
        Me.InfoLabel3.Text = SettingKeys.bem("")
        '
        'StopButton
        '
        Me.StopButton.Enabled = False
        Me.StopButton.Location = New System.Drawing.Point(249, 179)
        Me.StopButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.StopButton.Size = New System.Drawing.Size(39, 23)
        Me.StopButton.TabIndex = 22
        Me.StopButton.Text = SettingKeys.bem("")
        Me.StopButton.UseVisualStyleBackColor = True
        '
        'ConnectButton
        '
        Me.ConnectButton.Location = New System.Drawing.Point(21, 23)
        Me.ConnectButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.ConnectButton.Size = New System.Drawing.Size(66, 29)
        Me.ConnectButton.TabIndex = 12
        Me.ConnectButton.Text = SettingKeys.bem("")
        Me.ConnectButton.UseVisualStyleBackColor = True
        '
        'PortGroupBox
        '
        Me.PortGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.PortGroupBox.Controls.Add(Me.PortListBox)
        Me.PortGroupBox.Location = New System.Drawing.Point(201, 19)
        Me.PortGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(11))
        Me.PortGroupBox.Size = New System.Drawing.Size(87, 156)
        Me.PortGroupBox.TabIndex = 3
        Me.PortGroupBox.TabStop = False
        Me.PortGroupBox.Text = SettingKeys.bem("")
        '
        'PortListBox
        '
        Me.PortListBox.FormattingEnabled = True
        Me.PortListBox.Location = New System.Drawing.Point(6, 16)
        Me.PortListBox.Name = SettingKeys.bem("sVLK}PG" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.PortListBox.Size = New System.Drawing.Size(79, 134)
        Me.PortListBox.TabIndex = 7
        '
        'SendButton
        '
        Me.SendButton.Location = New System.Drawing.Point(207, 179)
        Me.SendButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.SendButton.Size = New System.Drawing.Size(42, 23)
        Me.SendButton.TabIndex = 13
        Me.SendButton.Text = SettingKeys.bem("")
        Me.SendButton.UseVisualStyleBackColor = True
        '
        'NumberComboBox
        '
        Me.NumberComboBox.FormattingEnabled = True
        Me.NumberComboBox.Items.AddRange(New Object() {SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(13)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(12)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(11)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(10)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(9)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(8)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(7)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(6)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(14)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(13)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(11))})
        Me.NumberComboBox.Location = New System.Drawing.Point(123, 42)
        Me.NumberComboBox.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(11))
        Me.NumberComboBox.Size = New System.Drawing.Size(46, 21)
        Me.NumberComboBox.TabIndex = 19
        Me.NumberComboBox.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12))
        '
        'NumberLabel
        '
        Me.NumberLabel.AutoSize = True
        Me.NumberLabel.BackColor = System.Drawing.Color.Transparent
        Me.NumberLabel.Location = New System.Drawing.Point(117, 16)
        Me.NumberLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.NumberLabel.Size = New System.Drawing.Size(73, 13)
        Me.NumberLabel.TabIndex = 20
        Me.NumberLabel.Text = SettingKeys.bem("")
        '
        'SendProgress
        '
        Me.SendProgress.Location = New System.Drawing.Point(9, 276)
        Me.SendProgress.Name = SettingKeys.bem("")
        Me.SendProgress.Size = New System.Drawing.Size(489, 23)
        Me.SendProgress.TabIndex = 10
        '
        'WaitLabel
        '
        Me.WaitLabel.AutoSize = True
        Me.WaitLabel.BackColor = System.Drawing.Color.Transparent
        Me.WaitLabel.Location = New System.Drawing.Point(15, 104)
        Me.WaitLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.WaitLabel.Size = New System.Drawing.Size(77, 13)
        Me.WaitLabel.TabIndex = 5
        Me.WaitLabel.Text = SettingKeys.bem("")
        Me.WaitLabel.Visible = False
        '
        'SelectButton
        '
        Me.SelectButton.Location = New System.Drawing.Point(9, 65)
        Me.SelectButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.SelectButton.Size = New System.Drawing.Size(93, 29)
        Me.SelectButton.TabIndex = 2
        Me.SelectButton.Text = SettingKeys.bem("")
        Me.SelectButton.UseVisualStyleBackColor = True
        '
        'FileLabel
        '
        Me.FileLabel.AutoSize = True
        Me.FileLabel.BackColor = System.Drawing.Color.Transparent
        Me.FileLabel.Location = New System.Drawing.Point(9, 23)
        Me.FileLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(6))
        Me.FileLabel.Size = New System.Drawing.Size(66, 13)
        Me.FileLabel.TabIndex = 1
        Me.FileLabel.Text = SettingKeys.bem("")
        '
        'FileTextBox
        '
        Me.FileTextBox.Location = New System.Drawing.Point(9, 39)
        Me.FileTextBox.Name = SettingKeys.bem("kZGK}PG" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.FileTextBox.ReadOnly = True
        Me.FileTextBox.Size = New System.Drawing.Size(94, 21)
        Me.FileTextBox.TabIndex = 0
        Me.FileTextBox.Text = SettingKeys.bem("")
        '
        'ListPageGroupBox
        '
        Me.ListPageGroupBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ListPageGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.ListPageGroupBox.Controls.Add(Me.HeaderGroup)
        Me.ListPageGroupBox.Controls.Add(Me.SideGroup)
        Me.ListPageGroupBox.Location = New System.Drawing.Point(3, 7)
        Me.ListPageGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(7))
        Me.ListPageGroupBox.Size = New System.Drawing.Size(800, 227)
        Me.ListPageGroupBox.TabIndex = 3
        Me.ListPageGroupBox.TabStop = False
        Me.ListPageGroupBox.Visible = False
        '
        'HeaderGroup
        '
        Me.HeaderGroup.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.HeaderGroup.Controls.Add(Me.LimitLabel)
        Me.HeaderGroup.Controls.Add(Me.RetrySpin)
        Me.HeaderGroup.Controls.Add(Me.RetryLabel)
        Me.HeaderGroup.Controls.Add(Me.TimeoutSpin)
        Me.HeaderGroup.Controls.Add(Me.TimeoutLabel)
        Me.HeaderGroup.Controls.Add(Me.CountSpin)
        Me.HeaderGroup.Controls.Add(Me.CountLabel)
        Me.HeaderGroup.Controls.Add(Me.LimitSpin)
        Me.HeaderGroup.Location = New System.Drawing.Point(6, 10)
        Me.HeaderGroup.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.HeaderGroup.Size = New System.Drawing.Size(105, 211)
        Me.HeaderGroup.TabIndex = 69
        Me.HeaderGroup.TabStop = False
        Me.HeaderGroup.Text = SettingKeys.bem("")
        '
        'LimitLabel
        '
        Me.LimitLabel.AutoSize = True
        Me.LimitLabel.BackColor = System.Drawing.Color.Transparent
        Me.LimitLabel.Location = New System.Drawing.Point(9, 162)
        Me.LimitLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.LimitLabel.Size = New System.Drawing.Size(33, 13)
        Me.LimitLabel.TabIndex = 7
        Me.LimitLabel.Text = SettingKeys.bem("")
        '
        'RetrySpin
        '
        Me.RetrySpin.Location = New System.Drawing.Point(45, 159)
        Me.RetrySpin.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.RetrySpin.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.RetrySpin.Size = New System.Drawing.Size(45, 21)
        Me.RetrySpin.TabIndex = 6
        '
        'RetryLabel
        '
        Me.RetryLabel.AutoSize = True
        Me.RetryLabel.BackColor = System.Drawing.Color.Transparent
        Me.RetryLabel.Location = New System.Drawing.Point(9, 123)
        Me.RetryLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.RetryLabel.Size = New System.Drawing.Size(26, 13)
        Me.RetryLabel.TabIndex = 5
        Me.RetryLabel.Text = SettingKeys.bem("")
        '
        'TimeoutSpin
        '
        Me.TimeoutSpin.Location = New System.Drawing.Point(45, 120)
        Me.TimeoutSpin.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.TimeoutSpin.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(11))
        Me.TimeoutSpin.Size = New System.Drawing.Size(45, 21)
        Me.TimeoutSpin.TabIndex = 4
        '
        'TimeoutLabel
        '
        Me.TimeoutLabel.AutoSize = True
        Me.TimeoutLabel.BackColor = System.Drawing.Color.Transparent
        Me.TimeoutLabel.Location = New System.Drawing.Point(9, 84)
        Me.TimeoutLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.TimeoutLabel.Size = New System.Drawing.Size(13, 13)
        Me.TimeoutLabel.TabIndex = 3
        Me.TimeoutLabel.Text = SettingKeys.bem("f")
        '
        'CountSpin
        '
        Me.CountSpin.Location = New System.Drawing.Point(45, 81)
        Me.CountSpin.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.CountSpin.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.CountSpin.Size = New System.Drawing.Size(45, 21)
        Me.CountSpin.TabIndex = 2
        '
        'CountLabel
        '
        Me.CountLabel.AutoSize = True
        Me.CountLabel.BackColor = System.Drawing.Color.Transparent
        Me.CountLabel.Location = New System.Drawing.Point(9, 45)
        Me.CountLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(6))
        Me.CountLabel.Size = New System.Drawing.Size(13, 13)
        Me.CountLabel.TabIndex = 1
        Me.CountLabel.Text = SettingKeys.bem("g")
        '
        'LimitSpin
        '
        Me.LimitSpin.Location = New System.Drawing.Point(45, 39)
        Me.LimitSpin.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.LimitSpin.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.LimitSpin.Size = New System.Drawing.Size(45, 21)
        Me.LimitSpin.TabIndex = 0
        '
        'SideGroup
        '
        Me.SideGroup.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.SideGroup.Controls.Add(Me.HelpButton)
        Me.SideGroup.Controls.Add(Me.ScanButton)
        Me.SideGroup.Controls.Add(Me.CancelButton2)
        Me.SideGroup.Controls.Add(Me.VerboseCheck)
        Me.SideGroup.Controls.Add(Me.BrowseButton2)
        Me.SideGroup.Controls.Add(Me.ResetButton)
        Me.SideGroup.Controls.Add(Me.ToolsGroup)
        Me.SideGroup.Controls.Add(Me.IndexLabel)
        Me.SideGroup.Controls.Add(Me.SubmitButton)
        Me.SideGroup.Controls.Add(Me.SizeComboBox)
        Me.SideGroup.Controls.Add(Me.LoopCheckBox)
        Me.SideGroup.Controls.Add(Me.AddButton)
        Me.SideGroup.Controls.Add(Me.DurationLabel)
        Me.SideGroup.Controls.Add(Me.ApplyButton2)
        Me.SideGroup.Controls.Add(Me.ItemsListBox)
        Me.SideGroup.Controls.Add(Me.CancelButton)
        Me.SideGroup.Controls.Add(Me.SizeCaptionLabel)
        Me.SideGroup.Controls.Add(Me.BrowseButton)
        Me.SideGroup.Controls.Add(Me.RemoveButton)
        Me.SideGroup.Location = New System.Drawing.Point(117, 10)
        Me.SideGroup.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.SideGroup.Size = New System.Drawing.Size(677, 211)
        Me.SideGroup.TabIndex = 68
        Me.SideGroup.TabStop = False
        Me.SideGroup.Text = SettingKeys.bem("")
        '
        'HelpButton
        '
        Me.HelpButton.Location = New System.Drawing.Point(494, 175)
        Me.HelpButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.HelpButton.Size = New System.Drawing.Size(102, 23)
        Me.HelpButton.TabIndex = 76
        Me.HelpButton.Text = SettingKeys.bem("")
        Me.HelpButton.UseVisualStyleBackColor = True
        '
        'ScanButton
        '
        Me.ScanButton.Location = New System.Drawing.Point(494, 151)
        Me.ScanButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.ScanButton.Size = New System.Drawing.Size(102, 25)
        Me.ScanButton.TabIndex = 75
        Me.ScanButton.Text = SettingKeys.bem("")
        Me.ScanButton.UseVisualStyleBackColor = True
        '
        'CancelButton2
        '
        Me.CancelButton2.Location = New System.Drawing.Point(494, 129)
        Me.CancelButton2.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.CancelButton2.Size = New System.Drawing.Size(102, 23)
        Me.CancelButton2.TabIndex = 74
        Me.CancelButton2.Text = SettingKeys.bem("")
        Me.CancelButton2.UseVisualStyleBackColor = True
        '
        'VerboseCheck
        '
        Me.VerboseCheck.AutoSize = True
        Me.VerboseCheck.BackColor = System.Drawing.Color.Transparent
        Me.VerboseCheck.Location = New System.Drawing.Point(154, 29)
        Me.VerboseCheck.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(7))
        Me.VerboseCheck.Size = New System.Drawing.Size(80, 17)
        Me.VerboseCheck.TabIndex = 73
        Me.VerboseCheck.Text = SettingKeys.bem("")
        Me.VerboseCheck.UseVisualStyleBackColor = False
        '
        'BrowseButton2
        '
        Me.BrowseButton2.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.BrowseButton2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BrowseButton2.Location = New System.Drawing.Point(9, 84)
        Me.BrowseButton2.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.BrowseButton2.Size = New System.Drawing.Size(35, 33)
        Me.BrowseButton2.TabIndex = 72
        Me.BrowseButton2.UseVisualStyleBackColor = True
        '
        'ResetButton
        '
        Me.ResetButton.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.ResetButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ResetButton.Location = New System.Drawing.Point(9, 52)
        Me.ResetButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(6))
        Me.ResetButton.Size = New System.Drawing.Size(35, 35)
        Me.ResetButton.TabIndex = 71
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'ToolsGroup
        '
        Me.ToolsGroup.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.ToolsGroup.Controls.Add(Me.AutoSaveCheck)
        Me.ToolsGroup.Controls.Add(Me.ZoomLabel)
        Me.ToolsGroup.Controls.Add(Me.ZoomTrack)
        Me.ToolsGroup.Location = New System.Drawing.Point(602, 29)
        Me.ToolsGroup.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(6))
        Me.ToolsGroup.Size = New System.Drawing.Size(69, 162)
        Me.ToolsGroup.TabIndex = 70
        Me.ToolsGroup.TabStop = False
        Me.ToolsGroup.Text = SettingKeys.bem("")
        '
        'AutoSaveCheck
        '
        Me.AutoSaveCheck.AutoSize = True
        Me.AutoSaveCheck.BackColor = System.Drawing.Color.Transparent
        Me.AutoSaveCheck.Location = New System.Drawing.Point(9, 13)
        Me.AutoSaveCheck.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(8))
        Me.AutoSaveCheck.Size = New System.Drawing.Size(47, 17)
        Me.AutoSaveCheck.TabIndex = 71
        Me.AutoSaveCheck.Text = SettingKeys.bem("")
        Me.AutoSaveCheck.UseVisualStyleBackColor = False
        '
        'ZoomLabel
        '
        Me.ZoomLabel.AutoSize = True
        Me.ZoomLabel.BackColor = System.Drawing.Color.Transparent
        Me.ZoomLabel.Location = New System.Drawing.Point(21, 32)
        Me.ZoomLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.ZoomLabel.Size = New System.Drawing.Size(23, 13)
        Me.ZoomLabel.TabIndex = 71
        Me.ZoomLabel.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(17) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'ZoomTrack
        '
        Me.ZoomTrack.AutoSize = False
        Me.ZoomTrack.BackColor = System.Drawing.Color.Silver
        Me.ZoomTrack.Location = New System.Drawing.Point(21, 52)
        Me.ZoomTrack.Maximum = 30
        Me.ZoomTrack.Minimum = 5
        Me.ZoomTrack.Name = SettingKeys.bem("")
        Me.ZoomTrack.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.ZoomTrack.RightToLeftLayout = True
        Me.ZoomTrack.Size = New System.Drawing.Size(24, 84)
        Me.ZoomTrack.TabIndex = 67
        Me.ZoomTrack.Value = 15
        '
        'IndexLabel
        '
        Me.IndexLabel.AutoSize = True
        Me.IndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.IndexLabel.Location = New System.Drawing.Point(47, 32)
        Me.IndexLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.IndexLabel.Size = New System.Drawing.Size(13, 13)
        Me.IndexLabel.TabIndex = 63
        Me.IndexLabel.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(15))
        '
        'SubmitButton
        '
        Me.SubmitButton.Location = New System.Drawing.Point(494, 107)
        Me.SubmitButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(7))
        Me.SubmitButton.Size = New System.Drawing.Size(102, 23)
        Me.SubmitButton.TabIndex = 67
        Me.SubmitButton.Text = SettingKeys.bem("")
        Me.SubmitButton.UseVisualStyleBackColor = True
        '
        'SizeComboBox
        '
        Me.SizeComboBox.FormattingEnabled = True
        Me.SizeComboBox.Items.AddRange(New Object() {SettingKeys.DecodeString(ChrW(&H201C) & "ÚÒýÀðÈãÓÙ"), SettingKeys.DecodeString("¼µËÛÑÔ÷Åã"), SettingKeys.DecodeString("¼õÎãÈÒÇâ"), SettingKeys.DecodeString("¸ÅÒçÈÐÎâ"), SettingKeys.DecodeString("¾çÈÐÎâ"), SettingKeys.DecodeString("»ÎÒàÏéÖöÆÚÙÏÖ²É"), SettingKeys.DecodeString("º¯Î¨ÔæÓã»"), SettingKeys.DecodeString("½ðÒãôôÕÌÆ× ¾ÑÑöÒ"), SettingKeys.DecodeString("ÀÏÑÅÔæÒï"), SettingKeys.DecodeString("¾çÈÐÀ§ÆÅ"), SettingKeys.DecodeString("¸ðÓÐÖµËÏÆÆ")})
        Me.SizeComboBox.Location = New System.Drawing.Point(426, 28)
        Me.SizeComboBox.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.SizeComboBox.Size = New System.Drawing.Size(67, 21)
        Me.SizeComboBox.TabIndex = 54
        Me.SizeComboBox.Text = SettingKeys.bem("")
        '
        'LoopCheckBox
        '
        Me.LoopCheckBox.AutoSize = True
        Me.LoopCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.LoopCheckBox.Location = New System.Drawing.Point(240, 30)
        Me.LoopCheckBox.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.LoopCheckBox.Size = New System.Drawing.Size(47, 17)
        Me.LoopCheckBox.TabIndex = 66
        Me.LoopCheckBox.Text = SettingKeys.bem("")
        Me.LoopCheckBox.UseVisualStyleBackColor = False
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(494, 41)
        Me.AddButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.AddButton.Size = New System.Drawing.Size(102, 23)
        Me.AddButton.TabIndex = 60
        Me.AddButton.Text = SettingKeys.bem("")
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'DurationLabel
        '
        Me.DurationLabel.AutoSize = True
        Me.DurationLabel.BackColor = System.Drawing.Color.Transparent
        Me.DurationLabel.Location = New System.Drawing.Point(85, 33)
        Me.DurationLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.DurationLabel.Size = New System.Drawing.Size(54, 13)
        Me.DurationLabel.TabIndex = 64
        Me.DurationLabel.Text = SettingKeys.bem("")
        '
        'ApplyButton2
        '
        Me.ApplyButton2.Location = New System.Drawing.Point(494, 63)
        Me.ApplyButton2.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.ApplyButton2.Size = New System.Drawing.Size(102, 23)
        Me.ApplyButton2.TabIndex = 1
        Me.ApplyButton2.Text = SettingKeys.bem("")
        Me.ApplyButton2.UseVisualStyleBackColor = True
        '
        'ItemsListBox
        '
        Me.ItemsListBox.FormattingEnabled = True
        Me.ItemsListBox.Location = New System.Drawing.Point(50, 52)
        Me.ItemsListBox.Name = SettingKeys.bem("sVLK}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.ItemsListBox.Size = New System.Drawing.Size(443, 147)
        Me.ItemsListBox.TabIndex = 57
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(494, 17)
        Me.CancelButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(6))
        Me.CancelButton.Size = New System.Drawing.Size(102, 25)
        Me.CancelButton.TabIndex = 58
        Me.CancelButton.Text = SettingKeys.bem("")
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'SizeCaptionLabel
        '
        Me.SizeCaptionLabel.AutoSize = True
        Me.SizeCaptionLabel.BackColor = System.Drawing.Color.Transparent
        Me.SizeCaptionLabel.Location = New System.Drawing.Point(423, 12)
        Me.SizeCaptionLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.SizeCaptionLabel.Size = New System.Drawing.Size(73, 13)
        Me.SizeCaptionLabel.TabIndex = 61
        Me.SizeCaptionLabel.Text = SettingKeys.bem("")
        '
        'BrowseButton
        '
        Me.BrowseButton.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.BrowseButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BrowseButton.Enabled = False
        Me.BrowseButton.Location = New System.Drawing.Point(9, 116)
        Me.BrowseButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.BrowseButton.Size = New System.Drawing.Size(35, 34)
        Me.BrowseButton.TabIndex = 59
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(494, 85)
        Me.RemoveButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.RemoveButton.Size = New System.Drawing.Size(102, 23)
        Me.RemoveButton.TabIndex = 14
        Me.RemoveButton.Text = SettingKeys.bem("")
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'TreeGroupBox
        '
        Me.TreeGroupBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TreeGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.TreeGroupBox.Controls.Add(Me.ContentTree)
        Me.TreeGroupBox.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeGroupBox.Location = New System.Drawing.Point(27, 19)
        Me.TreeGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(7))
        Me.TreeGroupBox.Size = New System.Drawing.Size(66, 153)
        Me.TreeGroupBox.TabIndex = 36
        Me.TreeGroupBox.TabStop = False
        Me.TreeGroupBox.Text = SettingKeys.bem("")
        '
        'ContentTree
        '
        Me.ContentTree.BackColor = System.Drawing.Color.Silver
        Me.ContentTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentTree.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContentTree.ImageIndex = 0
        Me.ContentTree.ImageList = Me.IconList
        Me.ContentTree.Location = New System.Drawing.Point(3, 17)
        Me.ContentTree.Name = SettingKeys.bem("kMZZiVZH" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.ContentTree.SelectedImageIndex = 0
        Me.ContentTree.Size = New System.Drawing.Size(60, 133)
        Me.ContentTree.TabIndex = 72
        '
        'IconList
        '
        Me.IconList.ImageStream = CType(resources.GetObject(SettingKeys.bem("")), System.Windows.Forms.ImageListStreamer)
        ' The icon art is not in the resources: four blank icons stand for it.
        Me.IconList.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16)})
        Me.IconList.TransparentColor = System.Drawing.Color.Transparent
        Me.IconList.Images.SetKeyName(0, SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(17) & "V\P"))
        Me.IconList.Images.SetKeyName(1, SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(17) & "V\P"))
        Me.IconList.Images.SetKeyName(2, SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(17) & "V\P"))
        Me.IconList.Images.SetKeyName(3, SettingKeys.bem("[VL" & Global.Microsoft.VisualBasic.ChrW(17) & "]RO"))
        '
        'FillColorDialog
        '
        Me.FillColorDialog.Color = System.Drawing.Color.Red
        '
        'ShadowColorDialog
        '
        Me.ShadowColorDialog.Color = System.Drawing.Color.Red
        '
        'BlinkTimer
        '
        Me.BlinkTimer.Interval = 30
        '
        'LabelFontDialog
        '
        Me.LabelFontDialog.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'BackColorGroupBox
        '
        Me.BackColorGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.BackColorGroupBox.Controls.Add(Me.BackColorBox)
        Me.BackColorGroupBox.Controls.Add(Me.BackColorButton)
        Me.BackColorGroupBox.Enabled = False
        Me.BackColorGroupBox.Location = New System.Drawing.Point(255, 16)
        Me.BackColorGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(8))
        Me.BackColorGroupBox.Size = New System.Drawing.Size(237, 45)
        Me.BackColorGroupBox.TabIndex = 50
        Me.BackColorGroupBox.TabStop = False
        Me.BackColorGroupBox.Text = SettingKeys.bem("")
        '
        'BackColorBox
        '
        Me.BackColorBox.BackColor = System.Drawing.Color.Black
        Me.BackColorBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BackColorBox.Location = New System.Drawing.Point(9, 13)
        Me.BackColorBox.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(8))
        Me.BackColorBox.Size = New System.Drawing.Size(192, 23)
        Me.BackColorBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.BackColorBox.TabIndex = 41
        Me.BackColorBox.TabStop = False
        '
        'BackColorButton
        '
        Me.BackColorButton.Enabled = False
        Me.BackColorButton.Location = New System.Drawing.Point(207, 16)
        Me.BackColorButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(8))
        Me.BackColorButton.Size = New System.Drawing.Size(27, 23)
        Me.BackColorButton.TabIndex = 40
        Me.BackColorButton.Text = SettingKeys.bem("}")
        Me.BackColorButton.UseVisualStyleBackColor = True
        '
        'EffectColorDialog
        '
        Me.EffectColorDialog.Color = System.Drawing.Color.Red
        '
        'ImageOpenDialog
        '
        Me.ImageOpenDialog.DereferenceLinks = False
        '
        'EffectGroupBox
        '
        Me.EffectGroupBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.EffectGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.EffectGroupBox.Controls.Add(Me.BackgroundGroupBox)
        Me.EffectGroupBox.Controls.Add(Me.SpeedGroupBox)
        Me.EffectGroupBox.Controls.Add(Me.TimingGroupBox)
        Me.EffectGroupBox.Controls.Add(Me.SourceGroupBox)
        Me.EffectGroupBox.Controls.Add(Me.BackColorGroupBox)
        Me.EffectGroupBox.Location = New System.Drawing.Point(1108, 6)
        Me.EffectGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.EffectGroupBox.Size = New System.Drawing.Size(83, 237)
        Me.EffectGroupBox.TabIndex = 51
        Me.EffectGroupBox.TabStop = False
        Me.EffectGroupBox.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(31))
        Me.EffectGroupBox.Visible = False
        '
        'BackgroundGroupBox
        '
        Me.BackgroundGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.BackgroundGroupBox.Controls.Add(Me.BackgroundComboBox)
        Me.BackgroundGroupBox.Controls.Add(Me.BackgroundRadio3)
        Me.BackgroundGroupBox.Controls.Add(Me.BackgroundBrowseButton)
        Me.BackgroundGroupBox.Controls.Add(Me.BackgroundPathTextBox)
        Me.BackgroundGroupBox.Controls.Add(Me.BackgroundRadio2)
        Me.BackgroundGroupBox.Controls.Add(Me.BackgroundRadio1)
        Me.BackgroundGroupBox.Controls.Add(Me.BackgroundColorGroupBox)
        Me.BackgroundGroupBox.Location = New System.Drawing.Point(507, 10)
        Me.BackgroundGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.BackgroundGroupBox.Size = New System.Drawing.Size(453, 104)
        Me.BackgroundGroupBox.TabIndex = 60
        Me.BackgroundGroupBox.TabStop = False
        Me.BackgroundGroupBox.Text = SettingKeys.bem("")
        '
        'BackgroundComboBox
        '
        Me.BackgroundComboBox.FormattingEnabled = True
        Me.BackgroundComboBox.Items.AddRange(New Object() {SettingKeys.bem("")})
        Me.BackgroundComboBox.Location = New System.Drawing.Point(129, 78)
        Me.BackgroundComboBox.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.BackgroundComboBox.Size = New System.Drawing.Size(199, 21)
        Me.BackgroundComboBox.TabIndex = 66
        Me.BackgroundComboBox.Text = SettingKeys.bem("")
        '
        'BackgroundRadio3
        '
        Me.BackgroundRadio3.AutoSize = True
        Me.BackgroundRadio3.BackColor = System.Drawing.Color.Transparent
        Me.BackgroundRadio3.Location = New System.Drawing.Point(27, 81)
        Me.BackgroundRadio3.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(7))
        Me.BackgroundRadio3.Size = New System.Drawing.Size(66, 17)
        Me.BackgroundRadio3.TabIndex = 64
        Me.BackgroundRadio3.Text = SettingKeys.bem("")
        Me.BackgroundRadio3.UseVisualStyleBackColor = False
        '
        'BackgroundBrowseButton
        '
        Me.BackgroundBrowseButton.BackColor = System.Drawing.Color.Transparent
        Me.BackgroundBrowseButton.Enabled = False
        Me.BackgroundBrowseButton.Location = New System.Drawing.Point(333, 55)
        Me.BackgroundBrowseButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(11))
        Me.BackgroundBrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BackgroundBrowseButton.TabIndex = 55
        Me.BackgroundBrowseButton.Text = SettingKeys.bem("p")
        Me.BackgroundBrowseButton.UseVisualStyleBackColor = False
        '
        'BackgroundPathTextBox
        '
        Me.BackgroundPathTextBox.Location = New System.Drawing.Point(129, 55)
        Me.BackgroundPathTextBox.Name = SettingKeys.bem("kZGK}PG" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.BackgroundPathTextBox.Size = New System.Drawing.Size(199, 21)
        Me.BackgroundPathTextBox.TabIndex = 54
        '
        'BackgroundRadio2
        '
        Me.BackgroundRadio2.AutoSize = True
        Me.BackgroundRadio2.BackColor = System.Drawing.Color.Transparent
        Me.BackgroundRadio2.Location = New System.Drawing.Point(27, 55)
        Me.BackgroundRadio2.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.BackgroundRadio2.Size = New System.Drawing.Size(52, 17)
        Me.BackgroundRadio2.TabIndex = 53
        Me.BackgroundRadio2.TabStop = True
        Me.BackgroundRadio2.Text = SettingKeys.bem("")
        Me.BackgroundRadio2.UseVisualStyleBackColor = False
        '
        'BackgroundRadio1
        '
        Me.BackgroundRadio1.AutoSize = True
        Me.BackgroundRadio1.BackColor = System.Drawing.Color.Transparent
        Me.BackgroundRadio1.Checked = True
        Me.BackgroundRadio1.Location = New System.Drawing.Point(27, 32)
        Me.BackgroundRadio1.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.BackgroundRadio1.Size = New System.Drawing.Size(43, 17)
        Me.BackgroundRadio1.TabIndex = 52
        Me.BackgroundRadio1.TabStop = True
        Me.BackgroundRadio1.Text = SettingKeys.bem("")
        Me.BackgroundRadio1.UseVisualStyleBackColor = False
        '
        'BackgroundColorGroupBox
        '
        Me.BackgroundColorGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.BackgroundColorGroupBox.Controls.Add(Me.BackgroundColorBox)
        Me.BackgroundColorGroupBox.Controls.Add(Me.BackgroundColorButton)
        Me.BackgroundColorGroupBox.Enabled = False
        Me.BackgroundColorGroupBox.Location = New System.Drawing.Point(126, 10)
        Me.BackgroundColorGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.BackgroundColorGroupBox.Size = New System.Drawing.Size(237, 42)
        Me.BackgroundColorGroupBox.TabIndex = 51
        Me.BackgroundColorGroupBox.TabStop = False
        '
        'BackgroundColorBox
        '
        Me.BackgroundColorBox.BackColor = System.Drawing.Color.Black
        Me.BackgroundColorBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BackgroundColorBox.Location = New System.Drawing.Point(9, 13)
        Me.BackgroundColorBox.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.BackgroundColorBox.Size = New System.Drawing.Size(192, 23)
        Me.BackgroundColorBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.BackgroundColorBox.TabIndex = 41
        Me.BackgroundColorBox.TabStop = False
        '
        'BackgroundColorButton
        '
        Me.BackgroundColorButton.Location = New System.Drawing.Point(207, 16)
        Me.BackgroundColorButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.BackgroundColorButton.Size = New System.Drawing.Size(27, 23)
        Me.BackgroundColorButton.TabIndex = 40
        Me.BackgroundColorButton.Text = SettingKeys.bem("}")
        Me.BackgroundColorButton.UseVisualStyleBackColor = True
        '
        'SpeedGroupBox
        '
        Me.SpeedGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.SpeedGroupBox.Controls.Add(Me.SpeedValueLabel)
        Me.SpeedGroupBox.Controls.Add(Me.SpeedUnitLabel)
        Me.SpeedGroupBox.Controls.Add(Me.SpeedTrack)
        Me.SpeedGroupBox.Controls.Add(Me.VariableSpeedRadio)
        Me.SpeedGroupBox.Controls.Add(Me.FixedSpeedRadio)
        Me.SpeedGroupBox.Controls.Add(Me.SpeedScheduleGroupBox)
        Me.SpeedGroupBox.Location = New System.Drawing.Point(9, 62)
        Me.SpeedGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.SpeedGroupBox.Size = New System.Drawing.Size(486, 169)
        Me.SpeedGroupBox.TabIndex = 59
        Me.SpeedGroupBox.TabStop = False
        Me.SpeedGroupBox.Text = SettingKeys.bem("")
        '
        'SpeedValueLabel
        '
        Me.SpeedValueLabel.AutoSize = True
        Me.SpeedValueLabel.BackColor = System.Drawing.Color.Transparent
        Me.SpeedValueLabel.Location = New System.Drawing.Point(174, 26)
        Me.SpeedValueLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.SpeedValueLabel.Size = New System.Drawing.Size(30, 13)
        Me.SpeedValueLabel.TabIndex = 74
        Me.SpeedValueLabel.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(26))
        '
        'SpeedUnitLabel
        '
        Me.SpeedUnitLabel.AutoSize = True
        Me.SpeedUnitLabel.BackColor = System.Drawing.Color.Transparent
        Me.SpeedUnitLabel.Location = New System.Drawing.Point(387, 23)
        Me.SpeedUnitLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.SpeedUnitLabel.Size = New System.Drawing.Size(36, 13)
        Me.SpeedUnitLabel.TabIndex = 73
        Me.SpeedUnitLabel.Text = SettingKeys.bem("")
        '
        'SpeedTrack
        '
        Me.SpeedTrack.AutoSize = False
        Me.SpeedTrack.BackColor = System.Drawing.Color.Silver
        Me.SpeedTrack.Location = New System.Drawing.Point(213, 19)
        Me.SpeedTrack.Maximum = 4
        Me.SpeedTrack.Minimum = 1
        Me.SpeedTrack.Name = SettingKeys.bem("")
        Me.SpeedTrack.Size = New System.Drawing.Size(168, 29)
        Me.SpeedTrack.TabIndex = 72
        Me.SpeedTrack.Value = 4
        '
        'VariableSpeedRadio
        '
        Me.VariableSpeedRadio.AutoSize = True
        Me.VariableSpeedRadio.BackColor = System.Drawing.Color.Transparent
        Me.VariableSpeedRadio.Location = New System.Drawing.Point(24, 39)
        Me.VariableSpeedRadio.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(8))
        Me.VariableSpeedRadio.Size = New System.Drawing.Size(136, 17)
        Me.VariableSpeedRadio.TabIndex = 71
        Me.VariableSpeedRadio.TabStop = True
        Me.VariableSpeedRadio.Text = SettingKeys.bem("")
        Me.VariableSpeedRadio.UseVisualStyleBackColor = False
        '
        'FixedSpeedRadio
        '
        Me.FixedSpeedRadio.AutoSize = True
        Me.FixedSpeedRadio.BackColor = System.Drawing.Color.Transparent
        Me.FixedSpeedRadio.Checked = True
        Me.FixedSpeedRadio.Location = New System.Drawing.Point(24, 19)
        Me.FixedSpeedRadio.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(11))
        Me.FixedSpeedRadio.Size = New System.Drawing.Size(72, 17)
        Me.FixedSpeedRadio.TabIndex = 70
        Me.FixedSpeedRadio.TabStop = True
        Me.FixedSpeedRadio.Text = SettingKeys.bem("")
        Me.FixedSpeedRadio.UseVisualStyleBackColor = False
        '
        'SpeedScheduleGroupBox
        '
        Me.SpeedScheduleGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleValueLabel3)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleUnitLabel3)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleValueLabel2)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleUnitLabel2)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleValueLabel1)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleUnitLabel1)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleCheck1)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleTime3)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleSpeed1)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleTime2)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleSpeed2)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleTime1)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleSpeed3)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleCheck3)
        Me.SpeedScheduleGroupBox.Controls.Add(Me.ScheduleCheck2)
        Me.SpeedScheduleGroupBox.Enabled = False
        Me.SpeedScheduleGroupBox.Location = New System.Drawing.Point(9, 58)
        Me.SpeedScheduleGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.SpeedScheduleGroupBox.Size = New System.Drawing.Size(423, 104)
        Me.SpeedScheduleGroupBox.TabIndex = 69
        Me.SpeedScheduleGroupBox.TabStop = False
        '
        'ScheduleValueLabel3
        '
        Me.ScheduleValueLabel3.AutoSize = True
        Me.ScheduleValueLabel3.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleValueLabel3.Location = New System.Drawing.Point(165, 78)
        Me.ScheduleValueLabel3.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.ScheduleValueLabel3.Size = New System.Drawing.Size(30, 13)
        Me.ScheduleValueLabel3.TabIndex = 80
        Me.ScheduleValueLabel3.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(26))
        '
        'ScheduleUnitLabel3
        '
        Me.ScheduleUnitLabel3.AutoSize = True
        Me.ScheduleUnitLabel3.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleUnitLabel3.Location = New System.Drawing.Point(375, 78)
        Me.ScheduleUnitLabel3.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(8))
        Me.ScheduleUnitLabel3.Size = New System.Drawing.Size(36, 13)
        Me.ScheduleUnitLabel3.TabIndex = 79
        Me.ScheduleUnitLabel3.Text = SettingKeys.bem("")
        '
        'ScheduleValueLabel2
        '
        Me.ScheduleValueLabel2.AutoSize = True
        Me.ScheduleValueLabel2.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleValueLabel2.Location = New System.Drawing.Point(165, 49)
        Me.ScheduleValueLabel2.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.ScheduleValueLabel2.Size = New System.Drawing.Size(30, 13)
        Me.ScheduleValueLabel2.TabIndex = 78
        Me.ScheduleValueLabel2.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(26))
        '
        'ScheduleUnitLabel2
        '
        Me.ScheduleUnitLabel2.AutoSize = True
        Me.ScheduleUnitLabel2.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleUnitLabel2.Location = New System.Drawing.Point(375, 52)
        Me.ScheduleUnitLabel2.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.ScheduleUnitLabel2.Size = New System.Drawing.Size(36, 13)
        Me.ScheduleUnitLabel2.TabIndex = 77
        Me.ScheduleUnitLabel2.Text = SettingKeys.bem("")
        '
        'ScheduleValueLabel1
        '
        Me.ScheduleValueLabel1.AutoSize = True
        Me.ScheduleValueLabel1.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleValueLabel1.Location = New System.Drawing.Point(165, 16)
        Me.ScheduleValueLabel1.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(8))
        Me.ScheduleValueLabel1.Size = New System.Drawing.Size(30, 13)
        Me.ScheduleValueLabel1.TabIndex = 76
        Me.ScheduleValueLabel1.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(26))
        '
        'ScheduleUnitLabel1
        '
        Me.ScheduleUnitLabel1.AutoSize = True
        Me.ScheduleUnitLabel1.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleUnitLabel1.Location = New System.Drawing.Point(375, 19)
        Me.ScheduleUnitLabel1.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.ScheduleUnitLabel1.Size = New System.Drawing.Size(36, 13)
        Me.ScheduleUnitLabel1.TabIndex = 75
        Me.ScheduleUnitLabel1.Text = SettingKeys.bem("")
        '
        'ScheduleCheck1
        '
        Me.ScheduleCheck1.AutoSize = True
        Me.ScheduleCheck1.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleCheck1.Location = New System.Drawing.Point(15, 16)
        Me.ScheduleCheck1.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.ScheduleCheck1.Size = New System.Drawing.Size(47, 17)
        Me.ScheduleCheck1.TabIndex = 3
        Me.ScheduleCheck1.Text = SettingKeys.bem("")
        Me.ScheduleCheck1.UseVisualStyleBackColor = False
        '
        'ScheduleTime3
        '
        Me.ScheduleTime3.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.ScheduleTime3.Location = New System.Drawing.Point(63, 71)
        Me.ScheduleTime3.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(6))
        Me.ScheduleTime3.ShowUpDown = True
        Me.ScheduleTime3.Size = New System.Drawing.Size(88, 21)
        Me.ScheduleTime3.TabIndex = 68
        '
        'ScheduleSpeed1
        '
        Me.ScheduleSpeed1.AutoSize = False
        Me.ScheduleSpeed1.BackColor = System.Drawing.Color.Silver
        Me.ScheduleSpeed1.Location = New System.Drawing.Point(201, 16)
        Me.ScheduleSpeed1.Maximum = 4
        Me.ScheduleSpeed1.Minimum = 1
        Me.ScheduleSpeed1.Name = SettingKeys.bem("")
        Me.ScheduleSpeed1.Size = New System.Drawing.Size(168, 26)
        Me.ScheduleSpeed1.TabIndex = 0
        Me.ScheduleSpeed1.Value = 1
        '
        'ScheduleTime2
        '
        Me.ScheduleTime2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.ScheduleTime2.Location = New System.Drawing.Point(63, 45)
        Me.ScheduleTime2.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(7))
        Me.ScheduleTime2.ShowUpDown = True
        Me.ScheduleTime2.Size = New System.Drawing.Size(88, 21)
        Me.ScheduleTime2.TabIndex = 67
        '
        'ScheduleSpeed2
        '
        Me.ScheduleSpeed2.AutoSize = False
        Me.ScheduleSpeed2.BackColor = System.Drawing.Color.Silver
        Me.ScheduleSpeed2.Location = New System.Drawing.Point(201, 45)
        Me.ScheduleSpeed2.Maximum = 4
        Me.ScheduleSpeed2.Minimum = 1
        Me.ScheduleSpeed2.Name = SettingKeys.bem("")
        Me.ScheduleSpeed2.Size = New System.Drawing.Size(168, 26)
        Me.ScheduleSpeed2.TabIndex = 1
        Me.ScheduleSpeed2.Value = 1
        '
        'ScheduleTime1
        '
        Me.ScheduleTime1.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.ScheduleTime1.Location = New System.Drawing.Point(63, 16)
        Me.ScheduleTime1.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(8))
        Me.ScheduleTime1.ShowUpDown = True
        Me.ScheduleTime1.Size = New System.Drawing.Size(88, 21)
        Me.ScheduleTime1.TabIndex = 66
        '
        'ScheduleSpeed3
        '
        Me.ScheduleSpeed3.AutoSize = False
        Me.ScheduleSpeed3.BackColor = System.Drawing.Color.Silver
        Me.ScheduleSpeed3.Location = New System.Drawing.Point(201, 71)
        Me.ScheduleSpeed3.Maximum = 4
        Me.ScheduleSpeed3.Minimum = 1
        Me.ScheduleSpeed3.Name = SettingKeys.bem("")
        Me.ScheduleSpeed3.Size = New System.Drawing.Size(168, 26)
        Me.ScheduleSpeed3.TabIndex = 2
        Me.ScheduleSpeed3.Value = 1
        '
        'ScheduleCheck3
        '
        Me.ScheduleCheck3.AutoSize = True
        Me.ScheduleCheck3.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleCheck3.Location = New System.Drawing.Point(15, 75)
        Me.ScheduleCheck3.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(8))
        Me.ScheduleCheck3.Size = New System.Drawing.Size(47, 17)
        Me.ScheduleCheck3.TabIndex = 5
        Me.ScheduleCheck3.Text = SettingKeys.bem("")
        Me.ScheduleCheck3.UseVisualStyleBackColor = False
        '
        'ScheduleCheck2
        '
        Me.ScheduleCheck2.AutoSize = True
        Me.ScheduleCheck2.BackColor = System.Drawing.Color.Transparent
        Me.ScheduleCheck2.Location = New System.Drawing.Point(15, 45)
        Me.ScheduleCheck2.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.ScheduleCheck2.Size = New System.Drawing.Size(47, 17)
        Me.ScheduleCheck2.TabIndex = 4
        Me.ScheduleCheck2.Text = SettingKeys.bem("")
        Me.ScheduleCheck2.UseVisualStyleBackColor = False
        '
        'TimingGroupBox
        '
        Me.TimingGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.TimingGroupBox.Controls.Add(Me.OptionRadio)
        Me.TimingGroupBox.Controls.Add(Me.AltOptionRadio)
        Me.TimingGroupBox.Controls.Add(Me.GroupMain)
        Me.TimingGroupBox.Controls.Add(Me.PeriodEnd3)
        Me.TimingGroupBox.Controls.Add(Me.PeriodStart3)
        Me.TimingGroupBox.Controls.Add(Me.PeriodEnd2)
        Me.TimingGroupBox.Controls.Add(Me.PeriodStart2)
        Me.TimingGroupBox.Controls.Add(Me.PeriodEnd1)
        Me.TimingGroupBox.Controls.Add(Me.PeriodStart1)
        Me.TimingGroupBox.Controls.Add(Me.PeriodCheck3)
        Me.TimingGroupBox.Controls.Add(Me.PeriodCheck2)
        Me.TimingGroupBox.Controls.Add(Me.PeriodEndLabel)
        Me.TimingGroupBox.Controls.Add(Me.PeriodStartLabel)
        Me.TimingGroupBox.Controls.Add(Me.PeriodCheck1)
        Me.TimingGroupBox.Controls.Add(Me.DaysGroupBox)
        Me.TimingGroupBox.Location = New System.Drawing.Point(507, 117)
        Me.TimingGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.TimingGroupBox.Size = New System.Drawing.Size(453, 117)
        Me.TimingGroupBox.TabIndex = 58
        Me.TimingGroupBox.TabStop = False
        Me.TimingGroupBox.Text = SettingKeys.bem("")
        '
        'OptionRadio
        '
        Me.OptionRadio.AutoSize = True
        Me.OptionRadio.BackColor = System.Drawing.Color.Transparent
        Me.OptionRadio.Location = New System.Drawing.Point(249, 23)
        Me.OptionRadio.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.OptionRadio.Size = New System.Drawing.Size(14, 13)
        Me.OptionRadio.TabIndex = 74
        Me.OptionRadio.UseVisualStyleBackColor = False
        '
        'AltOptionRadio
        '
        Me.AltOptionRadio.AutoSize = True
        Me.AltOptionRadio.BackColor = System.Drawing.Color.Transparent
        Me.AltOptionRadio.Checked = True
        Me.AltOptionRadio.Location = New System.Drawing.Point(249, 62)
        Me.AltOptionRadio.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(6))
        Me.AltOptionRadio.Size = New System.Drawing.Size(14, 13)
        Me.AltOptionRadio.TabIndex = 73
        Me.AltOptionRadio.TabStop = True
        Me.AltOptionRadio.UseVisualStyleBackColor = False
        '
        'GroupMain
        '
        Me.GroupMain.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.GroupMain.Controls.Add(Me.DatePicker)
        Me.GroupMain.Location = New System.Drawing.Point(267, 11)
        Me.GroupMain.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.GroupMain.Size = New System.Drawing.Size(171, 36)
        Me.GroupMain.TabIndex = 72
        Me.GroupMain.TabStop = False
        Me.GroupMain.Text = SettingKeys.bem("")
        '
        'DatePicker
        '
        Me.DatePicker.Location = New System.Drawing.Point(9, 13)
        Me.DatePicker.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.DatePicker.Size = New System.Drawing.Size(157, 21)
        Me.DatePicker.TabIndex = 71
        '
        'PeriodEnd3
        '
        Me.PeriodEnd3.Enabled = False
        Me.PeriodEnd3.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.PeriodEnd3.Location = New System.Drawing.Point(141, 88)
        Me.PeriodEnd3.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.PeriodEnd3.ShowUpDown = True
        Me.PeriodEnd3.Size = New System.Drawing.Size(88, 21)
        Me.PeriodEnd3.TabIndex = 70
        '
        'PeriodStart3
        '
        Me.PeriodStart3.Enabled = False
        Me.PeriodStart3.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.PeriodStart3.Location = New System.Drawing.Point(48, 91)
        Me.PeriodStart3.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.PeriodStart3.ShowUpDown = True
        Me.PeriodStart3.Size = New System.Drawing.Size(88, 21)
        Me.PeriodStart3.TabIndex = 69
        '
        'PeriodEnd2
        '
        Me.PeriodEnd2.Enabled = False
        Me.PeriodEnd2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.PeriodEnd2.Location = New System.Drawing.Point(141, 64)
        Me.PeriodEnd2.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.PeriodEnd2.ShowUpDown = True
        Me.PeriodEnd2.Size = New System.Drawing.Size(88, 21)
        Me.PeriodEnd2.TabIndex = 68
        '
        'PeriodStart2
        '
        Me.PeriodStart2.Enabled = False
        Me.PeriodStart2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.PeriodStart2.Location = New System.Drawing.Point(48, 64)
        Me.PeriodStart2.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(11))
        Me.PeriodStart2.ShowUpDown = True
        Me.PeriodStart2.Size = New System.Drawing.Size(88, 21)
        Me.PeriodStart2.TabIndex = 67
        '
        'PeriodEnd1
        '
        Me.PeriodEnd1.Enabled = False
        Me.PeriodEnd1.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.PeriodEnd1.Location = New System.Drawing.Point(141, 36)
        Me.PeriodEnd1.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.PeriodEnd1.ShowUpDown = True
        Me.PeriodEnd1.Size = New System.Drawing.Size(88, 21)
        Me.PeriodEnd1.TabIndex = 66
        '
        'PeriodStart1
        '
        Me.PeriodStart1.Enabled = False
        Me.PeriodStart1.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.PeriodStart1.Location = New System.Drawing.Point(48, 36)
        Me.PeriodStart1.Name = SettingKeys.bem("{^KZkVRZoV\TZM" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.PeriodStart1.ShowUpDown = True
        Me.PeriodStart1.Size = New System.Drawing.Size(88, 21)
        Me.PeriodStart1.TabIndex = 65
        '
        'PeriodCheck3
        '
        Me.PeriodCheck3.AutoSize = True
        Me.PeriodCheck3.BackColor = System.Drawing.Color.Transparent
        Me.PeriodCheck3.Location = New System.Drawing.Point(6, 91)
        Me.PeriodCheck3.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.PeriodCheck3.Size = New System.Drawing.Size(47, 17)
        Me.PeriodCheck3.TabIndex = 64
        Me.PeriodCheck3.Text = SettingKeys.bem("")
        Me.PeriodCheck3.UseVisualStyleBackColor = False
        '
        'PeriodCheck2
        '
        Me.PeriodCheck2.AutoSize = True
        Me.PeriodCheck2.BackColor = System.Drawing.Color.Transparent
        Me.PeriodCheck2.Location = New System.Drawing.Point(6, 65)
        Me.PeriodCheck2.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(6))
        Me.PeriodCheck2.Size = New System.Drawing.Size(47, 17)
        Me.PeriodCheck2.TabIndex = 63
        Me.PeriodCheck2.Text = SettingKeys.bem("")
        Me.PeriodCheck2.UseVisualStyleBackColor = False
        '
        'PeriodEndLabel
        '
        Me.PeriodEndLabel.AutoSize = True
        Me.PeriodEndLabel.BackColor = System.Drawing.Color.Transparent
        Me.PeriodEndLabel.Location = New System.Drawing.Point(165, 19)
        Me.PeriodEndLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.PeriodEndLabel.Size = New System.Drawing.Size(41, 13)
        Me.PeriodEndLabel.TabIndex = 62
        Me.PeriodEndLabel.Text = SettingKeys.bem("")
        '
        'PeriodStartLabel
        '
        Me.PeriodStartLabel.AutoSize = True
        Me.PeriodStartLabel.BackColor = System.Drawing.Color.Transparent
        Me.PeriodStartLabel.Location = New System.Drawing.Point(75, 19)
        Me.PeriodStartLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.PeriodStartLabel.Size = New System.Drawing.Size(35, 13)
        Me.PeriodStartLabel.TabIndex = 61
        Me.PeriodStartLabel.Text = SettingKeys.bem("")
        '
        'PeriodCheck1
        '
        Me.PeriodCheck1.AutoSize = True
        Me.PeriodCheck1.BackColor = System.Drawing.Color.Transparent
        Me.PeriodCheck1.Location = New System.Drawing.Point(6, 36)
        Me.PeriodCheck1.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(7))
        Me.PeriodCheck1.Size = New System.Drawing.Size(47, 17)
        Me.PeriodCheck1.TabIndex = 8
        Me.PeriodCheck1.Text = SettingKeys.bem("")
        Me.PeriodCheck1.UseVisualStyleBackColor = False
        '
        'DaysGroupBox
        '
        Me.DaysGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.DaysGroupBox.Controls.Add(Me.DayCheck1)
        Me.DaysGroupBox.Controls.Add(Me.DayCheck7)
        Me.DaysGroupBox.Controls.Add(Me.DayCheck2)
        Me.DaysGroupBox.Controls.Add(Me.DayCheck6)
        Me.DaysGroupBox.Controls.Add(Me.DayCheck3)
        Me.DaysGroupBox.Controls.Add(Me.DayCheck5)
        Me.DaysGroupBox.Controls.Add(Me.DayCheck4)
        Me.DaysGroupBox.Location = New System.Drawing.Point(267, 46)
        Me.DaysGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.DaysGroupBox.Size = New System.Drawing.Size(171, 66)
        Me.DaysGroupBox.TabIndex = 7
        Me.DaysGroupBox.TabStop = False
        Me.DaysGroupBox.Text = SettingKeys.bem("")
        '
        'DayCheck1
        '
        Me.DayCheck1.AutoSize = True
        Me.DayCheck1.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck1.Checked = True
        Me.DayCheck1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck1.Location = New System.Drawing.Point(15, 13)
        Me.DayCheck1.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.DayCheck1.Size = New System.Drawing.Size(51, 17)
        Me.DayCheck1.TabIndex = 0
        Me.DayCheck1.Text = SettingKeys.bem("")
        Me.DayCheck1.UseVisualStyleBackColor = False
        '
        'DayCheck7
        '
        Me.DayCheck7.AutoSize = True
        Me.DayCheck7.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck7.Checked = True
        Me.DayCheck7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck7.Location = New System.Drawing.Point(87, 49)
        Me.DayCheck7.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.DayCheck7.Size = New System.Drawing.Size(52, 17)
        Me.DayCheck7.TabIndex = 6
        Me.DayCheck7.Text = SettingKeys.bem("")
        Me.DayCheck7.UseVisualStyleBackColor = False
        '
        'DayCheck2
        '
        Me.DayCheck2.AutoSize = True
        Me.DayCheck2.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck2.Checked = True
        Me.DayCheck2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck2.Location = New System.Drawing.Point(15, 27)
        Me.DayCheck2.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(6))
        Me.DayCheck2.Size = New System.Drawing.Size(68, 17)
        Me.DayCheck2.TabIndex = 1
        Me.DayCheck2.Text = SettingKeys.bem("")
        Me.DayCheck2.UseVisualStyleBackColor = False
        '
        'DayCheck6
        '
        Me.DayCheck6.AutoSize = True
        Me.DayCheck6.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck6.Checked = True
        Me.DayCheck6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck6.Location = New System.Drawing.Point(87, 36)
        Me.DayCheck6.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.DayCheck6.Size = New System.Drawing.Size(69, 17)
        Me.DayCheck6.TabIndex = 5
        Me.DayCheck6.Text = SettingKeys.bem("")
        Me.DayCheck6.UseVisualStyleBackColor = False
        '
        'DayCheck3
        '
        Me.DayCheck3.AutoSize = True
        Me.DayCheck3.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck3.Checked = True
        Me.DayCheck3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck3.Location = New System.Drawing.Point(15, 42)
        Me.DayCheck3.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.DayCheck3.Size = New System.Drawing.Size(64, 17)
        Me.DayCheck3.TabIndex = 2
        Me.DayCheck3.Text = SettingKeys.bem("")
        Me.DayCheck3.UseVisualStyleBackColor = False
        '
        'DayCheck5
        '
        Me.DayCheck5.AutoSize = True
        Me.DayCheck5.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck5.Checked = True
        Me.DayCheck5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck5.Location = New System.Drawing.Point(87, 23)
        Me.DayCheck5.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.DayCheck5.Size = New System.Drawing.Size(74, 17)
        Me.DayCheck5.TabIndex = 4
        Me.DayCheck5.Text = SettingKeys.bem("")
        Me.DayCheck5.UseVisualStyleBackColor = False
        '
        'DayCheck4
        '
        Me.DayCheck4.AutoSize = True
        Me.DayCheck4.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck4.Checked = True
        Me.DayCheck4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck4.Location = New System.Drawing.Point(87, 10)
        Me.DayCheck4.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.DayCheck4.Size = New System.Drawing.Size(71, 17)
        Me.DayCheck4.TabIndex = 3
        Me.DayCheck4.Text = SettingKeys.bem("")
        Me.DayCheck4.UseVisualStyleBackColor = False
        '
        'SourceGroupBox
        '
        Me.SourceGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.SourceGroupBox.Controls.Add(Me.ModeComboBox2)
        Me.SourceGroupBox.Controls.Add(Me.ThemeComboBox)
        Me.SourceGroupBox.Location = New System.Drawing.Point(9, 16)
        Me.SourceGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.SourceGroupBox.Size = New System.Drawing.Size(240, 45)
        Me.SourceGroupBox.TabIndex = 57
        Me.SourceGroupBox.TabStop = False
        Me.SourceGroupBox.Text = SettingKeys.bem("")
        '
        'ModeComboBox2
        '
        Me.ModeComboBox2.FormattingEnabled = True
        Me.ModeComboBox2.Items.AddRange(New Object() {SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem("")})
        Me.ModeComboBox2.Location = New System.Drawing.Point(162, 16)
        Me.ModeComboBox2.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(8))
        Me.ModeComboBox2.Size = New System.Drawing.Size(67, 21)
        Me.ModeComboBox2.TabIndex = 57
        Me.ModeComboBox2.Text = SettingKeys.bem("")
        '
        'ThemeComboBox
        '
        Me.ThemeComboBox.FormattingEnabled = True
        Me.ThemeComboBox.Items.AddRange(New Object() {SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(14)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(13)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(12)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(11)), SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(10))})
        Me.ThemeComboBox.Location = New System.Drawing.Point(9, 16)
        Me.ThemeComboBox.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.ThemeComboBox.Size = New System.Drawing.Size(151, 21)
        Me.ThemeComboBox.TabIndex = 55
        Me.ThemeComboBox.Text = SettingKeys.bem("")
        '
        'SpareTabPage
        '
        Me.SpareTabPage.Location = New System.Drawing.Point(0, 0)
        Me.SpareTabPage.Name = SettingKeys.bem("k^]o^XZ" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.SpareTabPage.Size = New System.Drawing.Size(200, 100)
        Me.SpareTabPage.TabIndex = 0
        Me.SpareTabPage.Text = SettingKeys.bem("")
        Me.SpareTabPage.UseVisualStyleBackColor = True
        '
        'EffectTimer1
        '
        Me.EffectTimer1.Interval = 1
        '
        'EffectTimer2
        '
        Me.EffectTimer2.Interval = 10
        '
        'EffectTimer3
        '
        Me.EffectTimer3.Interval = 1
        '
        'EffectTimer4
        '
        Me.EffectTimer4.Interval = 1
        '
        'EffectTimer5
        '
        Me.EffectTimer5.Interval = 1
        '
        'EffectTimer6
        '
        Me.EffectTimer6.Interval = 1
        '
        'EffectTimer7
        '
        Me.EffectTimer7.Interval = 1
        '
        'EffectTimer8
        '
        Me.EffectTimer8.Interval = 1
        '
        'EffectTimer10
        '
        Me.EffectTimer10.Interval = 10
        '
        'EffectTimer11
        '
        Me.EffectTimer11.Interval = 10
        '
        'EffectTimer12
        '
        Me.EffectTimer12.Interval = 10
        '
        'EffectTimer13
        '
        Me.EffectTimer13.Interval = 1
        '
        'EffectTimer14
        '
        Me.EffectTimer14.Interval = 10
        '
        'MainToolStrip
        '
        Me.MainToolStrip.AutoSize = False
        Me.MainToolStrip.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.MainToolStrip.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.MainToolStrip.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolButton, Me.SaveToolButton, Me.NewToolButton, Me.DeleteToolButton, Me.ToolbarButton, Me.SendToolButton, Me.ToolbarSeparator, Me.PlayToolButton, Me.StopToolButton, Me.RefreshToolButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 25)
        Me.MainToolStrip.Name = SettingKeys.bem("kPPSlKMVO" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.MainToolStrip.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.MainToolStrip.Size = New System.Drawing.Size(1259, 49)
        Me.MainToolStrip.TabIndex = 53
        Me.MainToolStrip.Text = SettingKeys.bem("kPPSlKMVO" & Global.Microsoft.VisualBasic.ChrW(14))
        '
        'OpenToolButton
        '
        Me.OpenToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolButton.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.OpenToolButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.OpenToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolButton.Name = SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.OpenToolButton.Size = New System.Drawing.Size(36, 46)
        Me.OpenToolButton.Text = SettingKeys.bem("")
        '
        'SaveToolButton
        '
        Me.SaveToolButton.AutoSize = False
        Me.SaveToolButton.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.SaveToolButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SaveToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolButton.Name = SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.SaveToolButton.Size = New System.Drawing.Size(35, 35)
        Me.SaveToolButton.ToolTipText = SettingKeys.bem("")
        '
        'NewToolButton
        '
        Me.NewToolButton.AutoSize = False
        Me.NewToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewToolButton.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.NewToolButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NewToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolButton.Name = SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.NewToolButton.Size = New System.Drawing.Size(35, 35)
        Me.NewToolButton.Text = SettingKeys.bem("")
        '
        'DeleteToolButton
        '
        Me.DeleteToolButton.AutoSize = False
        Me.DeleteToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DeleteToolButton.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.DeleteToolButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DeleteToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteToolButton.Name = SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.DeleteToolButton.Size = New System.Drawing.Size(35, 35)
        Me.DeleteToolButton.Text = SettingKeys.bem("")
        '
        'ToolbarButton
        '
        Me.ToolbarButton.AutoSize = False
        Me.ToolbarButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolbarButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolbarButton.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.ToolbarButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolbarButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolbarButton.Name = SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.ToolbarButton.Size = New System.Drawing.Size(46, 46)
        Me.ToolbarButton.Text = SettingKeys.bem("")
        '
        'SendToolButton
        '
        Me.SendToolButton.AutoSize = False
        Me.SendToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SendToolButton.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.SendToolButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SendToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SendToolButton.Name = SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.SendToolButton.Size = New System.Drawing.Size(35, 35)
        Me.SendToolButton.Text = SettingKeys.bem("")
        '
        'ToolbarSeparator
        '
        Me.ToolbarSeparator.Name = SettingKeys.bem("kPPSlKMVOlZO^M^KPM" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.ToolbarSeparator.Size = New System.Drawing.Size(6, 49)
        '
        'PlayToolButton
        '
        Me.PlayToolButton.AutoSize = False
        Me.PlayToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PlayToolButton.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(6) & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.PlayToolButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PlayToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlayToolButton.Name = SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(6))
        Me.PlayToolButton.Size = New System.Drawing.Size(35, 35)
        Me.PlayToolButton.Text = SettingKeys.bem("")
        '
        'StopToolButton
        '
        Me.StopToolButton.AutoSize = False
        Me.StopToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StopToolButton.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.StopToolButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StopToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StopToolButton.Name = SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.StopToolButton.Size = New System.Drawing.Size(35, 35)
        Me.StopToolButton.Text = SettingKeys.bem("")
        '
        'RefreshToolButton
        '
        Me.RefreshToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RefreshToolButton.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.RefreshToolButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RefreshToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshToolButton.Name = SettingKeys.bem("kPPSlKMVO}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.RefreshToolButton.Size = New System.Drawing.Size(36, 46)
        Me.RefreshToolButton.Text = SettingKeys.bem("")
        '
        'TreeContextMenu
        '
        Me.TreeContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpMenuItem, Me.PasteMenuItem})
        Me.TreeContextMenu.Name = SettingKeys.bem("|PQKZGKrZQJlKMVO" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.TreeContextMenu.Size = New System.Drawing.Size(173, 80)
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteMenuItem, Me.AddMenuItem})
        Me.HelpMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.HelpMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.HelpMenuItem.Name = SettingKeys.bem("")
        Me.HelpMenuItem.Size = New System.Drawing.Size(172, 38)
        Me.HelpMenuItem.Text = SettingKeys.bem("")
        '
        'DeleteMenuItem
        '
        Me.DeleteMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.DeleteMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DeleteMenuItem.Name = SettingKeys.bem("æºç" & Global.Microsoft.VisualBasic.ChrW(149) & "æ¹kPPSlKMVOrZQJvKZR")
        Me.DeleteMenuItem.Size = New System.Drawing.Size(156, 38)
        Me.DeleteMenuItem.Text = SettingKeys.bem("")
        '
        'AddMenuItem
        '
        Me.AddMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.AddMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AddMenuItem.Name = SettingKeys.bem("ç" & Global.Microsoft.VisualBasic.ChrW(149) & "ç" & Global.Microsoft.VisualBasic.ChrW(152) & "ç" & Global.Microsoft.VisualBasic.ChrW(142) & "ä³ç" & Global.Microsoft.VisualBasic.ChrW(145) & "kPPSlKMVOrZQJvKZR")
        Me.AddMenuItem.Size = New System.Drawing.Size(156, 38)
        Me.AddMenuItem.Text = SettingKeys.bem("")
        '
        'PasteMenuItem
        '
        Me.PasteMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.PasteMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PasteMenuItem.Name = SettingKeys.bem("")
        Me.PasteMenuItem.Size = New System.Drawing.Size(172, 38)
        Me.PasteMenuItem.Text = SettingKeys.bem("")
        '
        'ListContextMenu
        '
        Me.ListContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyMenuItem, Me.HelpMenuItem2})
        Me.ListContextMenu.Name = SettingKeys.bem("|PQKZGKrZQJlKMVO" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.ListContextMenu.Size = New System.Drawing.Size(177, 80)
        Me.ListContextMenu.Text = SettingKeys.bem("")
        '
        'CopyMenuItem
        '
        Me.CopyMenuItem.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CopyMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("kPPSlKMVOrZQJvKZR" & Global.Microsoft.VisualBasic.ChrW(17) & "vR^XZ")), System.Drawing.Image)
        Me.CopyMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CopyMenuItem.Name = SettingKeys.bem("kPPSlKMVOrZQJvKZR")
        Me.CopyMenuItem.Size = New System.Drawing.Size(176, 38)
        Me.CopyMenuItem.Text = SettingKeys.bem("")
        '
        'HelpMenuItem2
        '
        Me.HelpMenuItem2.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.HelpMenuItem2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.HelpMenuItem2.Name = SettingKeys.bem("")
        Me.HelpMenuItem2.Size = New System.Drawing.Size(176, 38)
        Me.HelpMenuItem2.Text = SettingKeys.bem("")
        '
        'ImageContextMenu
        '
        Me.ImageContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitMenuItem})
        Me.ImageContextMenu.Name = SettingKeys.bem("|PQKZGKrZQJlKMVO" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.ImageContextMenu.Size = New System.Drawing.Size(115, 42)
        '
        'ExitMenuItem
        '
        Me.ExitMenuItem.Image = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.ExitMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ExitMenuItem.Name = SettingKeys.bem("")
        Me.ExitMenuItem.Size = New System.Drawing.Size(114, 38)
        Me.ExitMenuItem.Text = SettingKeys.bem("")
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Interval = 1
        '
        'PreviewGroupBox
        '
        Me.PreviewGroupBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.PreviewGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.PreviewGroupBox.Controls.Add(Me.PathGroup)
        Me.PreviewGroupBox.Controls.Add(Me.CountGroup)
        Me.PreviewGroupBox.Location = New System.Drawing.Point(917, 10)
        Me.PreviewGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.PreviewGroupBox.Size = New System.Drawing.Size(78, 227)
        Me.PreviewGroupBox.TabIndex = 60
        Me.PreviewGroupBox.TabStop = False
        Me.PreviewGroupBox.Visible = False
        '
        'PathGroup
        '
        Me.PathGroup.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.PathGroup.Controls.Add(Me.OkButton)
        Me.PathGroup.Controls.Add(Me.WidthNumeric2)
        Me.PathGroup.Controls.Add(Me.ApplyButton3)
        Me.PathGroup.Controls.Add(Me.ProfileCombo)
        Me.PathGroup.Controls.Add(Me.StatusLabel4)
        Me.PathGroup.Controls.Add(Me.CaptionLabel)
        Me.PathGroup.Controls.Add(Me.WidthSpin)
        Me.PathGroup.Controls.Add(Me.OptionsGroupBox)
        Me.PathGroup.Controls.Add(Me.EnableCheck)
        Me.PathGroup.Location = New System.Drawing.Point(117, 13)
        Me.PathGroup.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(7))
        Me.PathGroup.Size = New System.Drawing.Size(849, 211)
        Me.PathGroup.TabIndex = 71
        Me.PathGroup.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.OkButton.Location = New System.Drawing.Point(25, 8)
        Me.OkButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(9) & Global.Microsoft.VisualBasic.ChrW(7))
        Me.OkButton.Size = New System.Drawing.Size(25, 23)
        Me.OkButton.TabIndex = 138
        Me.OkButton.Text = SettingKeys.bem("v")
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'WidthNumeric2
        '
        Me.WidthNumeric2.Location = New System.Drawing.Point(200, 11)
        Me.WidthNumeric2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.WidthNumeric2.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(7) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.WidthNumeric2.Size = New System.Drawing.Size(39, 21)
        Me.WidthNumeric2.TabIndex = 17
        Me.WidthNumeric2.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'ApplyButton3
        '
        Me.ApplyButton3.BackColor = System.Drawing.SystemColors.Desktop
        Me.ApplyButton3.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ApplyButton3.Location = New System.Drawing.Point(2, 8)
        Me.ApplyButton3.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(9) & Global.Microsoft.VisualBasic.ChrW(8))
        Me.ApplyButton3.Size = New System.Drawing.Size(25, 23)
        Me.ApplyButton3.TabIndex = 137
        Me.ApplyButton3.Text = SettingKeys.bem("}")
        Me.ApplyButton3.UseVisualStyleBackColor = False
        '
        'ProfileCombo
        '
        Me.ProfileCombo.FormattingEnabled = True
        Me.ProfileCombo.Location = New System.Drawing.Point(54, 10)
        Me.ProfileCombo.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.ProfileCombo.Size = New System.Drawing.Size(143, 21)
        Me.ProfileCombo.TabIndex = 136
        '
        'StatusLabel4
        '
        Me.StatusLabel4.AutoSize = True
        Me.StatusLabel4.BackColor = System.Drawing.Color.Transparent
        Me.StatusLabel4.Location = New System.Drawing.Point(578, 11)
        Me.StatusLabel4.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(7))
        Me.StatusLabel4.Size = New System.Drawing.Size(60, 13)
        Me.StatusLabel4.TabIndex = 43
        Me.StatusLabel4.Text = SettingKeys.bem("")
        '
        'CaptionLabel
        '
        Me.CaptionLabel.AutoSize = True
        Me.CaptionLabel.BackColor = System.Drawing.Color.Transparent
        Me.CaptionLabel.Location = New System.Drawing.Point(239, 14)
        Me.CaptionLabel.Name = SettingKeys.bem("")
        Me.CaptionLabel.Size = New System.Drawing.Size(31, 13)
        Me.CaptionLabel.TabIndex = 18
        Me.CaptionLabel.Text = SettingKeys.bem("")
        '
        'WidthSpin
        '
        Me.WidthSpin.Location = New System.Drawing.Point(536, 11)
        Me.WidthSpin.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.WidthSpin.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.WidthSpin.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.WidthSpin.Size = New System.Drawing.Size(39, 21)
        Me.WidthSpin.TabIndex = 42
        Me.WidthSpin.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.OptionsGroupBox.Controls.Add(Me.FooterGroupBox)
        Me.OptionsGroupBox.Controls.Add(Me.SettingsGroupBox)
        Me.OptionsGroupBox.Controls.Add(Me.CountGroupBox)
        Me.OptionsGroupBox.Controls.Add(Me.OutputGroupBox)
        Me.OptionsGroupBox.Controls.Add(Me.CompressCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.AutoSaveCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.AdvancedGroupBox)
        Me.OptionsGroupBox.Controls.Add(Me.ShowGridCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.LoggingCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.EnableCheckBox)
        Me.OptionsGroupBox.Location = New System.Drawing.Point(3, 26)
        Me.OptionsGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.OptionsGroupBox.Size = New System.Drawing.Size(831, 179)
        Me.OptionsGroupBox.TabIndex = 37
        Me.OptionsGroupBox.TabStop = False
        '
        'FooterGroupBox
        '
        Me.FooterGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.FooterGroupBox.Controls.Add(Me.MarksCheckBox)
        Me.FooterGroupBox.Controls.Add(Me.FontComboBox)
        Me.FooterGroupBox.Controls.Add(Me.ApplyButton)
        Me.FooterGroupBox.Controls.Add(Me.DismissButton)
        Me.FooterGroupBox.Controls.Add(Me.SwatchOne)
        Me.FooterGroupBox.Controls.Add(Me.SwatchThree)
        Me.FooterGroupBox.Controls.Add(Me.SwatchTwo)
        Me.FooterGroupBox.Controls.Add(Me.SizeLabel)
        Me.FooterGroupBox.Controls.Add(Me.HintLabel2)
        Me.FooterGroupBox.Controls.Add(Me.NoteLabel2)
        Me.FooterGroupBox.Controls.Add(Me.SwatchFour)
        Me.FooterGroupBox.Controls.Add(Me.HeightNumeric)
        Me.FooterGroupBox.Controls.Add(Me.OffsetXNumeric)
        Me.FooterGroupBox.Controls.Add(Me.OffsetYNumeric)
        Me.FooterGroupBox.Controls.Add(Me.ModeComboBox)
        Me.FooterGroupBox.Controls.Add(Me.PreviewPictureBox)
        Me.FooterGroupBox.Controls.Add(Me.WidthNumeric)
        Me.FooterGroupBox.Enabled = False
        Me.FooterGroupBox.Location = New System.Drawing.Point(297, 29)
        Me.FooterGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.FooterGroupBox.Size = New System.Drawing.Size(237, 146)
        Me.FooterGroupBox.TabIndex = 17
        Me.FooterGroupBox.TabStop = False
        Me.FooterGroupBox.Text = SettingKeys.bem("")
        '
        'MarksCheckBox
        '
        Me.MarksCheckBox.AutoSize = True
        Me.MarksCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.MarksCheckBox.Checked = True
        Me.MarksCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MarksCheckBox.Location = New System.Drawing.Point(6, 104)
        Me.MarksCheckBox.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.MarksCheckBox.Size = New System.Drawing.Size(54, 17)
        Me.MarksCheckBox.TabIndex = 54
        Me.MarksCheckBox.Text = SettingKeys.bem("R^MTL")
        Me.MarksCheckBox.UseVisualStyleBackColor = False
        '
        'FontComboBox
        '
        Me.FontComboBox.FormattingEnabled = True
        Me.FontComboBox.Location = New System.Drawing.Point(123, 16)
        Me.FontComboBox.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.FontComboBox.Size = New System.Drawing.Size(103, 21)
        Me.FontComboBox.TabIndex = 52
        Me.FontComboBox.Text = SettingKeys.bem("")
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(225, 91)
        Me.ApplyButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.ApplyButton.Size = New System.Drawing.Size(21, 19)
        Me.ApplyButton.TabIndex = 51
        Me.ApplyButton.UseVisualStyleBackColor = True
        Me.ApplyButton.Visible = False
        '
        'DismissButton
        '
        Me.DismissButton.Location = New System.Drawing.Point(225, 65)
        Me.DismissButton.Name = SettingKeys.bem("}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.DismissButton.Size = New System.Drawing.Size(21, 19)
        Me.DismissButton.TabIndex = 50
        Me.DismissButton.UseVisualStyleBackColor = True
        Me.DismissButton.Visible = False
        '
        'SwatchOne
        '
        Me.SwatchOne.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SwatchOne.Location = New System.Drawing.Point(99, 120)
        Me.SwatchOne.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.SwatchOne.Size = New System.Drawing.Size(129, 16)
        Me.SwatchOne.TabIndex = 49
        Me.SwatchOne.TabStop = False
        '
        'SwatchThree
        '
        Me.SwatchThree.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SwatchThree.Location = New System.Drawing.Point(99, 101)
        Me.SwatchThree.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.SwatchThree.Size = New System.Drawing.Size(129, 16)
        Me.SwatchThree.TabIndex = 48
        Me.SwatchThree.TabStop = False
        '
        'SwatchTwo
        '
        Me.SwatchTwo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SwatchTwo.Location = New System.Drawing.Point(99, 82)
        Me.SwatchTwo.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.SwatchTwo.Size = New System.Drawing.Size(129, 16)
        Me.SwatchTwo.TabIndex = 47
        Me.SwatchTwo.TabStop = False
        '
        'SizeLabel
        '
        Me.SizeLabel.AutoSize = True
        Me.SizeLabel.BackColor = System.Drawing.Color.Transparent
        Me.SizeLabel.Location = New System.Drawing.Point(60, 84)
        Me.SizeLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(11))
        Me.SizeLabel.Size = New System.Drawing.Size(38, 13)
        Me.SizeLabel.TabIndex = 46
        Me.SizeLabel.Text = SettingKeys.bem("")
        '
        'HintLabel2
        '
        Me.HintLabel2.AutoSize = True
        Me.HintLabel2.BackColor = System.Drawing.Color.Transparent
        Me.HintLabel2.Location = New System.Drawing.Point(60, 104)
        Me.HintLabel2.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(10))
        Me.HintLabel2.Size = New System.Drawing.Size(33, 13)
        Me.HintLabel2.TabIndex = 45
        Me.HintLabel2.Text = SettingKeys.bem("")
        '
        'NoteLabel2
        '
        Me.NoteLabel2.AutoSize = True
        Me.NoteLabel2.BackColor = System.Drawing.Color.Transparent
        Me.NoteLabel2.Location = New System.Drawing.Point(63, 123)
        Me.NoteLabel2.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(7))
        Me.NoteLabel2.Size = New System.Drawing.Size(26, 13)
        Me.NoteLabel2.TabIndex = 44
        Me.NoteLabel2.Text = SettingKeys.bem("")
        '
        'SwatchFour
        '
        Me.SwatchFour.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SwatchFour.Location = New System.Drawing.Point(99, 62)
        Me.SwatchFour.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.SwatchFour.Size = New System.Drawing.Size(129, 16)
        Me.SwatchFour.TabIndex = 43
        Me.SwatchFour.TabStop = False
        '
        'HeightNumeric
        '
        Me.HeightNumeric.Location = New System.Drawing.Point(9, 62)
        Me.HeightNumeric.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.HeightNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.HeightNumeric.Size = New System.Drawing.Size(39, 21)
        Me.HeightNumeric.TabIndex = 40
        '
        'OffsetXNumeric
        '
        Me.OffsetXNumeric.Location = New System.Drawing.Point(50, 62)
        Me.OffsetXNumeric.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.OffsetXNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.OffsetXNumeric.Size = New System.Drawing.Size(39, 21)
        Me.OffsetXNumeric.TabIndex = 39
        '
        'OffsetYNumeric
        '
        Me.OffsetYNumeric.Location = New System.Drawing.Point(9, 39)
        Me.OffsetYNumeric.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.OffsetYNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.OffsetYNumeric.Size = New System.Drawing.Size(39, 21)
        Me.OffsetYNumeric.TabIndex = 19
        Me.OffsetYNumeric.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ModeComboBox
        '
        Me.ModeComboBox.FormattingEnabled = True
        Me.ModeComboBox.Items.AddRange(New Object() {SettingKeys.bem(""), SettingKeys.bem("")})
        Me.ModeComboBox.Location = New System.Drawing.Point(9, 16)
        Me.ModeComboBox.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.ModeComboBox.Size = New System.Drawing.Size(109, 21)
        Me.ModeComboBox.TabIndex = 18
        Me.ModeComboBox.Text = SettingKeys.bem("")
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PreviewPictureBox.Location = New System.Drawing.Point(99, 42)
        Me.PreviewPictureBox.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.PreviewPictureBox.Size = New System.Drawing.Size(129, 16)
        Me.PreviewPictureBox.TabIndex = 17
        Me.PreviewPictureBox.TabStop = False
        '
        'WidthNumeric
        '
        Me.WidthNumeric.Location = New System.Drawing.Point(50, 39)
        Me.WidthNumeric.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.WidthNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.WidthNumeric.Size = New System.Drawing.Size(39, 21)
        Me.WidthNumeric.TabIndex = 1
        Me.WidthNumeric.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'SettingsGroupBox
        '
        Me.SettingsGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.SettingsGroupBox.Controls.Add(Me.TitleLabel)
        Me.SettingsGroupBox.Controls.Add(Me.HeightNumeric2)
        Me.SettingsGroupBox.Controls.Add(Me.HeightLabel)
        Me.SettingsGroupBox.Controls.Add(Me.DepthNumeric)
        Me.SettingsGroupBox.Controls.Add(Me.DepthLabel)
        Me.SettingsGroupBox.Controls.Add(Me.FormatComboBox)
        Me.SettingsGroupBox.Controls.Add(Me.ThumbnailPictureBox)
        Me.SettingsGroupBox.Controls.Add(Me.ShowBordersCheckBox)
        Me.SettingsGroupBox.Controls.Add(Me.PrimaryRadio)
        Me.SettingsGroupBox.Controls.Add(Me.SecondaryRadio)
        Me.SettingsGroupBox.Controls.Add(Me.CountNumeric)
        Me.SettingsGroupBox.Enabled = False
        Me.SettingsGroupBox.Location = New System.Drawing.Point(6, 29)
        Me.SettingsGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.SettingsGroupBox.Size = New System.Drawing.Size(141, 143)
        Me.SettingsGroupBox.TabIndex = 11
        Me.SettingsGroupBox.TabStop = False
        Me.SettingsGroupBox.Text = SettingKeys.bem("")
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel.Location = New System.Drawing.Point(27, 104)
        Me.TitleLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.TitleLabel.Size = New System.Drawing.Size(34, 13)
        Me.TitleLabel.TabIndex = 36
        Me.TitleLabel.Text = SettingKeys.bem("")
        '
        'HeightNumeric2
        '
        Me.HeightNumeric2.Location = New System.Drawing.Point(63, 101)
        Me.HeightNumeric2.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.HeightNumeric2.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.HeightNumeric2.Size = New System.Drawing.Size(39, 21)
        Me.HeightNumeric2.TabIndex = 35
        Me.HeightNumeric2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'HeightLabel
        '
        Me.HeightLabel.AutoSize = True
        Me.HeightLabel.BackColor = System.Drawing.Color.Transparent
        Me.HeightLabel.Location = New System.Drawing.Point(33, 58)
        Me.HeightLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.HeightLabel.Size = New System.Drawing.Size(13, 13)
        Me.HeightLabel.TabIndex = 34
        Me.HeightLabel.Text = SettingKeys.bem("g")
        '
        'DepthNumeric
        '
        Me.DepthNumeric.Location = New System.Drawing.Point(63, 55)
        Me.DepthNumeric.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.DepthNumeric.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.DepthNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.DepthNumeric.Size = New System.Drawing.Size(39, 21)
        Me.DepthNumeric.TabIndex = 33
        '
        'DepthLabel
        '
        Me.DepthLabel.AutoSize = True
        Me.DepthLabel.BackColor = System.Drawing.Color.Transparent
        Me.DepthLabel.Location = New System.Drawing.Point(33, 78)
        Me.DepthLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.DepthLabel.Size = New System.Drawing.Size(13, 13)
        Me.DepthLabel.TabIndex = 32
        Me.DepthLabel.Text = SettingKeys.bem("f")
        '
        'FormatComboBox
        '
        Me.FormatComboBox.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormatComboBox.FormattingEnabled = True
        Me.FormatComboBox.Items.AddRange(New Object() {SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem("")})
        Me.FormatComboBox.Location = New System.Drawing.Point(15, 32)
        Me.FormatComboBox.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.FormatComboBox.Size = New System.Drawing.Size(88, 21)
        Me.FormatComboBox.TabIndex = 31
        Me.FormatComboBox.Text = SettingKeys.bem("")
        '
        'ThumbnailPictureBox
        '
        Me.ThumbnailPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ThumbnailPictureBox.Location = New System.Drawing.Point(6, 123)
        Me.ThumbnailPictureBox.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(7) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.ThumbnailPictureBox.Size = New System.Drawing.Size(129, 16)
        Me.ThumbnailPictureBox.TabIndex = 22
        Me.ThumbnailPictureBox.TabStop = False
        '
        'ShowBordersCheckBox
        '
        Me.ShowBordersCheckBox.AutoSize = True
        Me.ShowBordersCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ShowBordersCheckBox.Location = New System.Drawing.Point(6, 16)
        Me.ShowBordersCheckBox.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.ShowBordersCheckBox.Size = New System.Drawing.Size(60, 17)
        Me.ShowBordersCheckBox.TabIndex = 15
        Me.ShowBordersCheckBox.Text = SettingKeys.bem("")
        Me.ShowBordersCheckBox.UseVisualStyleBackColor = False
        '
        'PrimaryRadio
        '
        Me.PrimaryRadio.AutoSize = True
        Me.PrimaryRadio.BackColor = System.Drawing.Color.Transparent
        Me.PrimaryRadio.Location = New System.Drawing.Point(105, 49)
        Me.PrimaryRadio.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.PrimaryRadio.Size = New System.Drawing.Size(29, 17)
        Me.PrimaryRadio.TabIndex = 14
        Me.PrimaryRadio.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(18))
        Me.PrimaryRadio.UseVisualStyleBackColor = False
        '
        'SecondaryRadio
        '
        Me.SecondaryRadio.AutoSize = True
        Me.SecondaryRadio.BackColor = System.Drawing.Color.Transparent
        Me.SecondaryRadio.Checked = True
        Me.SecondaryRadio.Location = New System.Drawing.Point(105, 23)
        Me.SecondaryRadio.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.SecondaryRadio.Size = New System.Drawing.Size(29, 17)
        Me.SecondaryRadio.TabIndex = 13
        Me.SecondaryRadio.TabStop = True
        Me.SecondaryRadio.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(16))
        Me.SecondaryRadio.UseVisualStyleBackColor = False
        '
        'CountNumeric
        '
        Me.CountNumeric.Location = New System.Drawing.Point(63, 78)
        Me.CountNumeric.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.CountNumeric.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.CountNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.CountNumeric.Size = New System.Drawing.Size(39, 21)
        Me.CountNumeric.TabIndex = 1
        '
        'CountGroupBox
        '
        Me.CountGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.CountGroupBox.Controls.Add(Me.NoteLabel)
        Me.CountGroupBox.Controls.Add(Me.HintLabel)
        Me.CountGroupBox.Controls.Add(Me.OffsetNumeric)
        Me.CountGroupBox.Controls.Add(Me.OffsetLabel)
        Me.CountGroupBox.Controls.Add(Me.LogoPictureBox)
        Me.CountGroupBox.Controls.Add(Me.ExportRadio)
        Me.CountGroupBox.Controls.Add(Me.ImportRadio)
        Me.CountGroupBox.Controls.Add(Me.PathTextBox)
        Me.CountGroupBox.Controls.Add(Me.ConfirmCheckBox)
        Me.CountGroupBox.Controls.Add(Me.LimitNumeric)
        Me.CountGroupBox.Enabled = False
        Me.CountGroupBox.Location = New System.Drawing.Point(681, 29)
        Me.CountGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.CountGroupBox.Size = New System.Drawing.Size(138, 143)
        Me.CountGroupBox.TabIndex = 12
        Me.CountGroupBox.TabStop = False
        Me.CountGroupBox.Text = SettingKeys.bem("")
        '
        'NoteLabel
        '
        Me.NoteLabel.AutoSize = True
        Me.NoteLabel.BackColor = System.Drawing.Color.Transparent
        Me.NoteLabel.Location = New System.Drawing.Point(15, 71)
        Me.NoteLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.NoteLabel.Size = New System.Drawing.Size(13, 13)
        Me.NoteLabel.TabIndex = 36
        Me.NoteLabel.Text = SettingKeys.bem("g")
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.BackColor = System.Drawing.Color.Transparent
        Me.HintLabel.Location = New System.Drawing.Point(15, 94)
        Me.HintLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(8))
        Me.HintLabel.Size = New System.Drawing.Size(13, 13)
        Me.HintLabel.TabIndex = 35
        Me.HintLabel.Text = SettingKeys.bem("f")
        '
        'OffsetNumeric
        '
        Me.OffsetNumeric.Location = New System.Drawing.Point(39, 68)
        Me.OffsetNumeric.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.OffsetNumeric.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.OffsetNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.OffsetNumeric.Size = New System.Drawing.Size(39, 21)
        Me.OffsetNumeric.TabIndex = 27
        '
        'OffsetLabel
        '
        Me.OffsetLabel.AutoSize = True
        Me.OffsetLabel.BackColor = System.Drawing.Color.Transparent
        Me.OffsetLabel.Font = New System.Drawing.Font(SettingKeys.bem("rV\MPLPYK" & Global.Microsoft.VisualBasic.ChrW(31) & "l^QL" & Global.Microsoft.VisualBasic.ChrW(31) & "lZMVY"), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.OffsetLabel.Location = New System.Drawing.Point(15, 42)
        Me.OffsetLabel.Name = SettingKeys.bem("")
        Me.OffsetLabel.Size = New System.Drawing.Size(14, 26)
        Me.OffsetLabel.TabIndex = 26
        Me.OffsetLabel.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(20) & "25" & Global.Microsoft.VisualBasic.ChrW(18))
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LogoPictureBox.Location = New System.Drawing.Point(6, 120)
        Me.LogoPictureBox.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.LogoPictureBox.Size = New System.Drawing.Size(129, 16)
        Me.LogoPictureBox.TabIndex = 23
        Me.LogoPictureBox.TabStop = False
        '
        'ExportRadio
        '
        Me.ExportRadio.AutoSize = True
        Me.ExportRadio.BackColor = System.Drawing.Color.Transparent
        Me.ExportRadio.Location = New System.Drawing.Point(87, 58)
        Me.ExportRadio.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.ExportRadio.Size = New System.Drawing.Size(31, 17)
        Me.ExportRadio.TabIndex = 17
        Me.ExportRadio.Text = SettingKeys.bem("y")
        Me.ExportRadio.UseVisualStyleBackColor = False
        '
        'ImportRadio
        '
        Me.ImportRadio.AutoSize = True
        Me.ImportRadio.BackColor = System.Drawing.Color.Transparent
        Me.ImportRadio.Checked = True
        Me.ImportRadio.Location = New System.Drawing.Point(87, 32)
        Me.ImportRadio.Name = SettingKeys.bem("m^[VP}JKKPQ" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.ImportRadio.Size = New System.Drawing.Size(32, 17)
        Me.ImportRadio.TabIndex = 16
        Me.ImportRadio.TabStop = True
        Me.ImportRadio.Text = SettingKeys.bem("|")
        Me.ImportRadio.UseVisualStyleBackColor = False
        '
        'PathTextBox
        '
        Me.PathTextBox.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PathTextBox.Location = New System.Drawing.Point(39, 42)
        Me.PathTextBox.Name = SettingKeys.bem("")
        Me.PathTextBox.Size = New System.Drawing.Size(37, 21)
        Me.PathTextBox.TabIndex = 15
        Me.PathTextBox.Text = SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(7))
        '
        'ConfirmCheckBox
        '
        Me.ConfirmCheckBox.AutoSize = True
        Me.ConfirmCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ConfirmCheckBox.Location = New System.Drawing.Point(6, 16)
        Me.ConfirmCheckBox.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.ConfirmCheckBox.Size = New System.Drawing.Size(60, 17)
        Me.ConfirmCheckBox.TabIndex = 14
        Me.ConfirmCheckBox.Text = SettingKeys.bem("")
        Me.ConfirmCheckBox.UseVisualStyleBackColor = False
        '
        'LimitNumeric
        '
        Me.LimitNumeric.Location = New System.Drawing.Point(39, 91)
        Me.LimitNumeric.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.LimitNumeric.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.LimitNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.LimitNumeric.Size = New System.Drawing.Size(39, 21)
        Me.LimitNumeric.TabIndex = 13
        Me.LimitNumeric.Value = New Decimal(New Integer() {60, 0, 0, -2147483648})
        '
        'OutputGroupBox
        '
        Me.OutputGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.OutputGroupBox.Controls.Add(Me.StyleComboBox)
        Me.OutputGroupBox.Controls.Add(Me.OutputLabel)
        Me.OutputGroupBox.Controls.Add(Me.StatusLabel3)
        Me.OutputGroupBox.Controls.Add(Me.RetryNumeric)
        Me.OutputGroupBox.Controls.Add(Me.IconPictureBox)
        Me.OutputGroupBox.Controls.Add(Me.VerifyCheckBox)
        Me.OutputGroupBox.Controls.Add(Me.TimeoutNumeric)
        Me.OutputGroupBox.Controls.Add(Me.EncodingComboBox)
        Me.OutputGroupBox.Enabled = False
        Me.OutputGroupBox.Location = New System.Drawing.Point(543, 29)
        Me.OutputGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(8))
        Me.OutputGroupBox.Size = New System.Drawing.Size(135, 143)
        Me.OutputGroupBox.TabIndex = 10
        Me.OutputGroupBox.TabStop = False
        Me.OutputGroupBox.Text = SettingKeys.bem("")
        '
        'StyleComboBox
        '
        Me.StyleComboBox.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StyleComboBox.FormattingEnabled = True
        Me.StyleComboBox.Items.AddRange(New Object() {SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem("")})
        Me.StyleComboBox.Location = New System.Drawing.Point(9, 32)
        Me.StyleComboBox.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.StyleComboBox.Size = New System.Drawing.Size(103, 21)
        Me.StyleComboBox.TabIndex = 37
        Me.StyleComboBox.Text = SettingKeys.bem("")
        '
        'OutputLabel
        '
        Me.OutputLabel.AutoSize = True
        Me.OutputLabel.BackColor = System.Drawing.Color.Transparent
        Me.OutputLabel.Location = New System.Drawing.Point(45, 62)
        Me.OutputLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(7))
        Me.OutputLabel.Size = New System.Drawing.Size(13, 13)
        Me.OutputLabel.TabIndex = 36
        Me.OutputLabel.Text = SettingKeys.bem("g")
        '
        'StatusLabel3
        '
        Me.StatusLabel3.AutoSize = True
        Me.StatusLabel3.BackColor = System.Drawing.Color.Transparent
        Me.StatusLabel3.Location = New System.Drawing.Point(45, 84)
        Me.StatusLabel3.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(6))
        Me.StatusLabel3.Size = New System.Drawing.Size(13, 13)
        Me.StatusLabel3.TabIndex = 35
        Me.StatusLabel3.Text = SettingKeys.bem("f")
        '
        'RetryNumeric
        '
        Me.RetryNumeric.Location = New System.Drawing.Point(72, 58)
        Me.RetryNumeric.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.RetryNumeric.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.RetryNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.RetryNumeric.Size = New System.Drawing.Size(39, 21)
        Me.RetryNumeric.TabIndex = 22
        '
        'IconPictureBox
        '
        Me.IconPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.IconPictureBox.Location = New System.Drawing.Point(3, 120)
        Me.IconPictureBox.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(8) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.IconPictureBox.Size = New System.Drawing.Size(129, 16)
        Me.IconPictureBox.TabIndex = 21
        Me.IconPictureBox.TabStop = False
        '
        'VerifyCheckBox
        '
        Me.VerifyCheckBox.AutoSize = True
        Me.VerifyCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.VerifyCheckBox.Location = New System.Drawing.Point(6, 13)
        Me.VerifyCheckBox.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.VerifyCheckBox.Size = New System.Drawing.Size(60, 17)
        Me.VerifyCheckBox.TabIndex = 14
        Me.VerifyCheckBox.Text = SettingKeys.bem("")
        Me.VerifyCheckBox.UseVisualStyleBackColor = False
        '
        'TimeoutNumeric
        '
        Me.TimeoutNumeric.Location = New System.Drawing.Point(72, 84)
        Me.TimeoutNumeric.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TimeoutNumeric.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.TimeoutNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(8) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.TimeoutNumeric.Size = New System.Drawing.Size(39, 21)
        Me.TimeoutNumeric.TabIndex = 13
        Me.TimeoutNumeric.Value = New Decimal(New Integer() {40, 0, 0, -2147483648})
        '
        'EncodingComboBox
        '
        Me.EncodingComboBox.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EncodingComboBox.FormattingEnabled = True
        Me.EncodingComboBox.Items.AddRange(New Object() {SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem(""), SettingKeys.bem("")})
        Me.EncodingComboBox.Location = New System.Drawing.Point(9, 32)
        Me.EncodingComboBox.Name = SettingKeys.bem("|PR]P}PG" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.EncodingComboBox.Size = New System.Drawing.Size(103, 21)
        Me.EncodingComboBox.TabIndex = 9
        Me.EncodingComboBox.Text = SettingKeys.bem("")
        '
        'CompressCheckBox
        '
        Me.CompressCheckBox.AutoSize = True
        Me.CompressCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.CompressCheckBox.Location = New System.Drawing.Point(591, 15)
        Me.CompressCheckBox.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(9) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.CompressCheckBox.Size = New System.Drawing.Size(47, 17)
        Me.CompressCheckBox.TabIndex = 17
        Me.CompressCheckBox.Text = SettingKeys.bem("")
        Me.CompressCheckBox.UseVisualStyleBackColor = False
        '
        'AutoSaveCheckBox
        '
        Me.AutoSaveCheckBox.AutoSize = True
        Me.AutoSaveCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.AutoSaveCheckBox.Location = New System.Drawing.Point(720, 13)
        Me.AutoSaveCheckBox.Name = SettingKeys.bem("")
        Me.AutoSaveCheckBox.Size = New System.Drawing.Size(47, 17)
        Me.AutoSaveCheckBox.TabIndex = 20
        Me.AutoSaveCheckBox.Text = SettingKeys.bem("")
        Me.AutoSaveCheckBox.UseVisualStyleBackColor = False
        '
        'AdvancedGroupBox
        '
        Me.AdvancedGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.AdvancedGroupBox.Controls.Add(Me.InvertCheckBox)
        Me.AdvancedGroupBox.Controls.Add(Me.AdvancedLabel)
        Me.AdvancedGroupBox.Controls.Add(Me.ThreadsNumeric)
        Me.AdvancedGroupBox.Controls.Add(Me.ThreadsLabel)
        Me.AdvancedGroupBox.Controls.Add(Me.ScaleLabel)
        Me.AdvancedGroupBox.Controls.Add(Me.ScaleNumeric)
        Me.AdvancedGroupBox.Controls.Add(Me.ProfileComboBox)
        Me.AdvancedGroupBox.Controls.Add(Me.ColorPictureBox)
        Me.AdvancedGroupBox.Controls.Add(Me.BackupCheckBox)
        Me.AdvancedGroupBox.Controls.Add(Me.BackupCountNumeric)
        Me.AdvancedGroupBox.Enabled = False
        Me.AdvancedGroupBox.Location = New System.Drawing.Point(153, 29)
        Me.AdvancedGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(6))
        Me.AdvancedGroupBox.Size = New System.Drawing.Size(141, 146)
        Me.AdvancedGroupBox.TabIndex = 8
        Me.AdvancedGroupBox.TabStop = False
        Me.AdvancedGroupBox.Text = SettingKeys.bem("")
        '
        'InvertCheckBox
        '
        Me.InvertCheckBox.AutoSize = True
        Me.InvertCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.InvertCheckBox.Location = New System.Drawing.Point(72, 13)
        Me.InvertCheckBox.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(11))
        Me.InvertCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.InvertCheckBox.TabIndex = 39
        Me.InvertCheckBox.Text = SettingKeys.bem("")
        Me.InvertCheckBox.UseVisualStyleBackColor = False
        '
        'AdvancedLabel
        '
        Me.AdvancedLabel.AutoSize = True
        Me.AdvancedLabel.BackColor = System.Drawing.Color.Transparent
        Me.AdvancedLabel.Location = New System.Drawing.Point(48, 103)
        Me.AdvancedLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.AdvancedLabel.Size = New System.Drawing.Size(34, 13)
        Me.AdvancedLabel.TabIndex = 38
        Me.AdvancedLabel.Text = SettingKeys.bem("")
        '
        'ThreadsNumeric
        '
        Me.ThreadsNumeric.Location = New System.Drawing.Point(87, 101)
        Me.ThreadsNumeric.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.ThreadsNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.ThreadsNumeric.Size = New System.Drawing.Size(39, 21)
        Me.ThreadsNumeric.TabIndex = 37
        Me.ThreadsNumeric.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ThreadsLabel
        '
        Me.ThreadsLabel.AutoSize = True
        Me.ThreadsLabel.BackColor = System.Drawing.Color.Transparent
        Me.ThreadsLabel.Location = New System.Drawing.Point(63, 58)
        Me.ThreadsLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(14))
        Me.ThreadsLabel.Size = New System.Drawing.Size(13, 13)
        Me.ThreadsLabel.TabIndex = 36
        Me.ThreadsLabel.Text = SettingKeys.bem("g")
        '
        'ScaleLabel
        '
        Me.ScaleLabel.AutoSize = True
        Me.ScaleLabel.BackColor = System.Drawing.Color.Transparent
        Me.ScaleLabel.Location = New System.Drawing.Point(63, 78)
        Me.ScaleLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.ScaleLabel.Size = New System.Drawing.Size(13, 13)
        Me.ScaleLabel.TabIndex = 35
        Me.ScaleLabel.Text = SettingKeys.bem("f")
        '
        'ScaleNumeric
        '
        Me.ScaleNumeric.Location = New System.Drawing.Point(87, 55)
        Me.ScaleNumeric.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.ScaleNumeric.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.ScaleNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(12) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.ScaleNumeric.Size = New System.Drawing.Size(39, 21)
        Me.ScaleNumeric.TabIndex = 19
        '
        'ProfileComboBox
        '
        Me.ProfileComboBox.FormattingEnabled = True
        Me.ProfileComboBox.Items.AddRange(New Object() {SettingKeys.bem(""), SettingKeys.bem("")})
        Me.ProfileComboBox.Location = New System.Drawing.Point(15, 32)
        Me.ProfileComboBox.Name = SettingKeys.bem("")
        Me.ProfileComboBox.Size = New System.Drawing.Size(109, 21)
        Me.ProfileComboBox.TabIndex = 18
        Me.ProfileComboBox.Text = SettingKeys.bem("")
        '
        'ColorPictureBox
        '
        Me.ColorPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ColorPictureBox.Location = New System.Drawing.Point(6, 123)
        Me.ColorPictureBox.Name = SettingKeys.bem("oV\KJMZ}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.ColorPictureBox.Size = New System.Drawing.Size(129, 16)
        Me.ColorPictureBox.TabIndex = 17
        Me.ColorPictureBox.TabStop = False
        '
        'BackupCheckBox
        '
        Me.BackupCheckBox.AutoSize = True
        Me.BackupCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.BackupCheckBox.Location = New System.Drawing.Point(6, 13)
        Me.BackupCheckBox.Name = SettingKeys.bem("")
        Me.BackupCheckBox.Size = New System.Drawing.Size(60, 17)
        Me.BackupCheckBox.TabIndex = 12
        Me.BackupCheckBox.Text = SettingKeys.bem("")
        Me.BackupCheckBox.UseVisualStyleBackColor = False
        '
        'BackupCountNumeric
        '
        Me.BackupCountNumeric.Location = New System.Drawing.Point(87, 78)
        Me.BackupCountNumeric.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.BackupCountNumeric.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.BackupCountNumeric.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.BackupCountNumeric.Size = New System.Drawing.Size(39, 21)
        Me.BackupCountNumeric.TabIndex = 1
        Me.BackupCountNumeric.Value = New Decimal(New Integer() {20, 0, 0, -2147483648})
        '
        'ShowGridCheckBox
        '
        Me.ShowGridCheckBox.AutoSize = True
        Me.ShowGridCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ShowGridCheckBox.Location = New System.Drawing.Point(69, 15)
        Me.ShowGridCheckBox.Name = SettingKeys.bem("")
        Me.ShowGridCheckBox.Size = New System.Drawing.Size(47, 17)
        Me.ShowGridCheckBox.TabIndex = 18
        Me.ShowGridCheckBox.Text = SettingKeys.bem("")
        Me.ShowGridCheckBox.UseVisualStyleBackColor = False
        '
        'LoggingCheckBox
        '
        Me.LoggingCheckBox.AutoSize = True
        Me.LoggingCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.LoggingCheckBox.Location = New System.Drawing.Point(204, 15)
        Me.LoggingCheckBox.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(15))
        Me.LoggingCheckBox.Size = New System.Drawing.Size(47, 17)
        Me.LoggingCheckBox.TabIndex = 15
        Me.LoggingCheckBox.Text = SettingKeys.bem("")
        Me.LoggingCheckBox.UseVisualStyleBackColor = False
        '
        'EnableCheckBox
        '
        Me.EnableCheckBox.AutoSize = True
        Me.EnableCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.EnableCheckBox.Checked = True
        Me.EnableCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EnableCheckBox.Location = New System.Drawing.Point(406, 16)
        Me.EnableCheckBox.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(15) & Global.Microsoft.VisualBasic.ChrW(13))
        Me.EnableCheckBox.Size = New System.Drawing.Size(47, 17)
        Me.EnableCheckBox.TabIndex = 15
        Me.EnableCheckBox.Text = SettingKeys.bem("")
        Me.EnableCheckBox.UseVisualStyleBackColor = False
        '
        'EnableCheck
        '
        Me.EnableCheck.AutoSize = True
        Me.EnableCheck.BackColor = System.Drawing.Color.Transparent
        Me.EnableCheck.Location = New System.Drawing.Point(376, 12)
        Me.EnableCheck.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.EnableCheck.Size = New System.Drawing.Size(161, 17)
        Me.EnableCheck.TabIndex = 41
        Me.EnableCheck.Text = SettingKeys.bem("")
        Me.EnableCheck.UseVisualStyleBackColor = False
        '
        'CountGroup
        '
        Me.CountGroup.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.CountGroup.Controls.Add(Me.PrefixLabel)
        Me.CountGroup.Controls.Add(Me.PrefixSpin)
        Me.CountGroup.Controls.Add(Me.SuffixLabel)
        Me.CountGroup.Controls.Add(Me.SuffixSpin)
        Me.CountGroup.Controls.Add(Me.ThresholdLabel)
        Me.CountGroup.Controls.Add(Me.ThresholdSpin)
        Me.CountGroup.Controls.Add(Me.PathLabel)
        Me.CountGroup.Controls.Add(Me.PathSpin)
        Me.CountGroup.Location = New System.Drawing.Point(6, 10)
        Me.CountGroup.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(8))
        Me.CountGroup.Size = New System.Drawing.Size(105, 211)
        Me.CountGroup.TabIndex = 70
        Me.CountGroup.TabStop = False
        Me.CountGroup.Text = SettingKeys.bem("")
        '
        'PrefixLabel
        '
        Me.PrefixLabel.AutoSize = True
        Me.PrefixLabel.BackColor = System.Drawing.Color.Transparent
        Me.PrefixLabel.Location = New System.Drawing.Point(9, 162)
        Me.PrefixLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(12))
        Me.PrefixLabel.Size = New System.Drawing.Size(33, 13)
        Me.PrefixLabel.TabIndex = 7
        Me.PrefixLabel.Text = SettingKeys.bem("")
        '
        'PrefixSpin
        '
        Me.PrefixSpin.Location = New System.Drawing.Point(45, 159)
        Me.PrefixSpin.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.PrefixSpin.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.PrefixSpin.Size = New System.Drawing.Size(45, 21)
        Me.PrefixSpin.TabIndex = 6
        '
        'SuffixLabel
        '
        Me.SuffixLabel.AutoSize = True
        Me.SuffixLabel.BackColor = System.Drawing.Color.Transparent
        Me.SuffixLabel.Location = New System.Drawing.Point(9, 123)
        Me.SuffixLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(11))
        Me.SuffixLabel.Size = New System.Drawing.Size(26, 13)
        Me.SuffixLabel.TabIndex = 5
        Me.SuffixLabel.Text = SettingKeys.bem("")
        '
        'SuffixSpin
        '
        Me.SuffixSpin.Location = New System.Drawing.Point(45, 120)
        Me.SuffixSpin.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.SuffixSpin.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(8))
        Me.SuffixSpin.Size = New System.Drawing.Size(45, 21)
        Me.SuffixSpin.TabIndex = 4
        '
        'ThresholdLabel
        '
        Me.ThresholdLabel.AutoSize = True
        Me.ThresholdLabel.BackColor = System.Drawing.Color.Transparent
        Me.ThresholdLabel.Location = New System.Drawing.Point(9, 84)
        Me.ThresholdLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.ThresholdLabel.Size = New System.Drawing.Size(13, 13)
        Me.ThresholdLabel.TabIndex = 3
        Me.ThresholdLabel.Text = SettingKeys.bem("f")
        '
        'ThresholdSpin
        '
        Me.ThresholdSpin.Location = New System.Drawing.Point(45, 81)
        Me.ThresholdSpin.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.ThresholdSpin.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(7))
        Me.ThresholdSpin.Size = New System.Drawing.Size(45, 21)
        Me.ThresholdSpin.TabIndex = 2
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.BackColor = System.Drawing.Color.Transparent
        Me.PathLabel.Location = New System.Drawing.Point(9, 45)
        Me.PathLabel.Name = SettingKeys.bem("s^]ZS" & Global.Microsoft.VisualBasic.ChrW(11) & Global.Microsoft.VisualBasic.ChrW(9))
        Me.PathLabel.Size = New System.Drawing.Size(13, 13)
        Me.PathLabel.TabIndex = 1
        Me.PathLabel.Text = SettingKeys.bem("g")
        '
        'PathSpin
        '
        Me.PathSpin.Location = New System.Drawing.Point(45, 39)
        Me.PathSpin.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.PathSpin.Name = SettingKeys.bem("qJRZMV\jO{PHQ" & Global.Microsoft.VisualBasic.ChrW(6))
        Me.PathSpin.Size = New System.Drawing.Size(45, 21)
        Me.PathSpin.TabIndex = 0
        '
        'RefreshTimer2
        '
        Me.RefreshTimer2.Interval = 1
        '
        'PollTimer
        '
        Me.PollTimer.Interval = 1
        '
        'AutoRefreshTimer
        '
        Me.AutoRefreshTimer.Interval = 200
        '
        'TransferGroupBox
        '
        Me.TransferGroupBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TransferGroupBox.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.TransferGroupBox.Controls.Add(Me.SendGroupBox)
        Me.TransferGroupBox.Controls.Add(Me.FileLabel)
        Me.TransferGroupBox.Controls.Add(Me.SendProgress)
        Me.TransferGroupBox.Controls.Add(Me.FileTextBox)
        Me.TransferGroupBox.Controls.Add(Me.WaitLabel)
        Me.TransferGroupBox.Controls.Add(Me.SelectButton)
        Me.TransferGroupBox.Location = New System.Drawing.Point(1197, 8)
        Me.TransferGroupBox.Name = SettingKeys.bem("xMPJO}PG" & Global.Microsoft.VisualBasic.ChrW(12))
        Me.TransferGroupBox.Size = New System.Drawing.Size(41, 227)
        Me.TransferGroupBox.TabIndex = 65
        Me.TransferGroupBox.TabStop = False
        Me.TransferGroupBox.Text = SettingKeys.bem("")
        '
        'RetryTimer
        '
        Me.RetryTimer.Interval = 2000
        '
        'LoadProgress
        '
        Me.LoadProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LoadProgress.Location = New System.Drawing.Point(0, 702)
        Me.LoadProgress.Name = SettingKeys.bem("")
        Me.LoadProgress.Size = New System.Drawing.Size(1259, 23)
        Me.LoadProgress.TabIndex = 67
        Me.LoadProgress.Visible = False
        '
        'MainSplitter
        '
        Me.MainSplitter.BackColor = System.Drawing.Color.Gray
        Me.MainSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSplitter.Location = New System.Drawing.Point(0, 74)
        Me.MainSplitter.Name = SettingKeys.bem("lOSVK|PQK^VQZM" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.MainSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'MainSplitter.Panel1
        '
        Me.MainSplitter.Panel1.Controls.Add(Me.SideSplitter)
        '
        'MainSplitter.Panel2
        '
        Me.MainSplitter.Panel2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.MainSplitter.Panel2.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("lOSVK|PQK^VQZM" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(17) & "o^QZS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(17) & "}^\TXMPJQ[vR^XZ")), System.Drawing.Image)
        Me.MainSplitter.Panel2.Controls.Add(Me.ListPageGroupBox)
        Me.MainSplitter.Panel2.Controls.Add(Me.TransferGroupBox)
        Me.MainSplitter.Panel2.Controls.Add(Me.PreviewGroupBox)
        Me.MainSplitter.Panel2.Controls.Add(Me.EffectGroupBox)
        Me.MainSplitter.Size = New System.Drawing.Size(1259, 628)
        Me.MainSplitter.SplitterDistance = 370
        Me.MainSplitter.SplitterWidth = 3
        Me.MainSplitter.TabIndex = 68
        '
        'SideSplitter
        '
        Me.SideSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SideSplitter.Location = New System.Drawing.Point(0, 0)
        Me.SideSplitter.Name = SettingKeys.bem("lOSVK|PQK^VQZM" & Global.Microsoft.VisualBasic.ChrW(13))
        '
        'SideSplitter.Panel1
        '
        Me.SideSplitter.Panel1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SideSplitter.Panel1.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("lOSVK|PQK^VQZM" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(17) & "o^QZS" & Global.Microsoft.VisualBasic.ChrW(14) & Global.Microsoft.VisualBasic.ChrW(17) & "}^\TXMPJQ[vR^XZ")), System.Drawing.Image)
        Me.SideSplitter.Panel1.Controls.Add(Me.TreeGroupBox)
        '
        'SideSplitter.Panel2
        '
        Me.SideSplitter.Panel2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SideSplitter.Panel2.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("lOSVK|PQK^VQZM" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(17) & "o^QZS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(17) & "}^\TXMPJQ[vR^XZ")), System.Drawing.Image)
        Me.SideSplitter.Panel2.Controls.Add(Me.FooterPanel)
        Me.SideSplitter.Size = New System.Drawing.Size(1259, 370)
        Me.SideSplitter.SplitterDistance = 159
        Me.SideSplitter.SplitterWidth = 3
        Me.SideSplitter.TabIndex = 0
        '
        'FooterPanel
        '
        Me.FooterPanel.AutoScroll = True
        Me.FooterPanel.BackgroundImage = CType(resources.GetObject(SettingKeys.bem("")), System.Drawing.Image)
        Me.FooterPanel.Controls.Add(Me.LeftPanel)
        Me.FooterPanel.Controls.Add(Me.BottomPanel)
        Me.FooterPanel.Controls.Add(Me.RightPanel)
        Me.FooterPanel.Controls.Add(Me.ContentPanel)
        Me.FooterPanel.Controls.Add(Me.TopPanel)
        Me.FooterPanel.Location = New System.Drawing.Point(3, 3)
        Me.FooterPanel.Name = SettingKeys.bem("o^QZS" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.FooterPanel.Size = New System.Drawing.Size(1050, 367)
        Me.FooterPanel.TabIndex = 35
        '
        'BackupCheck
        '
        Me.BackupCheck.BackColor = System.Drawing.Color.Transparent
        Me.BackupCheck.Checked = True
        Me.BackupCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BackupCheck.Location = New System.Drawing.Point(1041, 49)
        Me.BackupCheck.Name = SettingKeys.bem("|WZ\T}PG" & Global.Microsoft.VisualBasic.ChrW(13))
        Me.BackupCheck.Size = New System.Drawing.Size(63, 16)
        Me.BackupCheck.TabIndex = 66
        Me.BackupCheck.Text = SettingKeys.bem("")
        Me.BackupCheck.UseVisualStyleBackColor = False
        '
        'PollTimer2
        '
        Me.PollTimer2.Interval = 1000
        '
        'AutoTimer
        '
        Me.AutoTimer.Interval = 50
        '
        'MainForm3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1259, 747)
        Me.Controls.Add(Me.MainSplitter)
        Me.Controls.Add(Me.LoadProgress)
        Me.Controls.Add(Me.BackupCheck)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.TopMenuStrip)
        Me.Controls.Add(Me.MainStatusStrip)
        Me.Font = New System.Drawing.Font(SettingKeys.bem("k^WPR^"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject(SettingKeys.bem("" & Global.Microsoft.VisualBasic.ChrW(27) & "KWVL" & Global.Microsoft.VisualBasic.ChrW(17) & "v\PQ")), System.Drawing.Icon)
        Me.Name = SettingKeys.bem("yPMR" & Global.Microsoft.VisualBasic.ChrW(14))
        Me.Text = SettingKeys.bem("")
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TopMenuStrip.ResumeLayout(False)
        Me.TopMenuStrip.PerformLayout()
        Me.ContentPanel.ResumeLayout(False)
        CType(Me.PointerPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailFour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailFive, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PreviewLarge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailSix, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailThree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailSeven, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailTwo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailEight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailOne, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainStatusStrip.ResumeLayout(False)
        Me.MainStatusStrip.PerformLayout()
        Me.PanelContextMenu.ResumeLayout(False)
        Me.SendGroupBox.ResumeLayout(False)
        Me.SendGroupBox.PerformLayout()
        Me.PortGroupBox.ResumeLayout(False)
        Me.ListPageGroupBox.ResumeLayout(False)
        Me.HeaderGroup.ResumeLayout(False)
        Me.HeaderGroup.PerformLayout()
        CType(Me.RetrySpin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimeoutSpin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CountSpin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LimitSpin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SideGroup.ResumeLayout(False)
        Me.SideGroup.PerformLayout()
        Me.ToolsGroup.ResumeLayout(False)
        Me.ToolsGroup.PerformLayout()
        CType(Me.ZoomTrack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TreeGroupBox.ResumeLayout(False)
        Me.BackColorGroupBox.ResumeLayout(False)
        CType(Me.BackColorBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EffectGroupBox.ResumeLayout(False)
        Me.BackgroundGroupBox.ResumeLayout(False)
        Me.BackgroundGroupBox.PerformLayout()
        Me.BackgroundColorGroupBox.ResumeLayout(False)
        CType(Me.BackgroundColorBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SpeedGroupBox.ResumeLayout(False)
        Me.SpeedGroupBox.PerformLayout()
        CType(Me.SpeedTrack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SpeedScheduleGroupBox.ResumeLayout(False)
        Me.SpeedScheduleGroupBox.PerformLayout()
        CType(Me.ScheduleSpeed1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScheduleSpeed2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScheduleSpeed3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TimingGroupBox.ResumeLayout(False)
        Me.TimingGroupBox.PerformLayout()
        Me.GroupMain.ResumeLayout(False)
        Me.DaysGroupBox.ResumeLayout(False)
        Me.DaysGroupBox.PerformLayout()
        Me.SourceGroupBox.ResumeLayout(False)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.TreeContextMenu.ResumeLayout(False)
        Me.ListContextMenu.ResumeLayout(False)
        Me.ImageContextMenu.ResumeLayout(False)
        Me.PreviewGroupBox.ResumeLayout(False)
        Me.PathGroup.ResumeLayout(False)
        Me.PathGroup.PerformLayout()
        CType(Me.WidthNumeric2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WidthSpin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OptionsGroupBox.ResumeLayout(False)
        Me.OptionsGroupBox.PerformLayout()
        Me.FooterGroupBox.ResumeLayout(False)
        Me.FooterGroupBox.PerformLayout()
        CType(Me.SwatchOne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwatchThree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwatchTwo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwatchFour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeightNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetXNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetYNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WidthNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SettingsGroupBox.ResumeLayout(False)
        Me.SettingsGroupBox.PerformLayout()
        CType(Me.HeightNumeric2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DepthNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThumbnailPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CountNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CountGroupBox.ResumeLayout(False)
        Me.CountGroupBox.PerformLayout()
        CType(Me.OffsetNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LimitNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OutputGroupBox.ResumeLayout(False)
        Me.OutputGroupBox.PerformLayout()
        CType(Me.RetryNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimeoutNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AdvancedGroupBox.ResumeLayout(False)
        Me.AdvancedGroupBox.PerformLayout()
        CType(Me.ThreadsNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScaleNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackupCountNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CountGroup.ResumeLayout(False)
        Me.CountGroup.PerformLayout()
        CType(Me.PrefixSpin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SuffixSpin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThresholdSpin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PathSpin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TransferGroupBox.ResumeLayout(False)
        Me.TransferGroupBox.PerformLayout()
        Me.MainSplitter.Panel1.ResumeLayout(False)
        Me.MainSplitter.Panel2.ResumeLayout(False)
        Me.MainSplitter.ResumeLayout(False)
        Me.SideSplitter.Panel1.ResumeLayout(False)
        Me.SideSplitter.Panel2.ResumeLayout(False)
        Me.SideSplitter.ResumeLayout(False)
        Me.FooterPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
