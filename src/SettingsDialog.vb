''' <summary>
''' Panel (board) settings. The caller pushes the panel's values into Settings1, shows this
''' dialog and pulls them back when AllowWrite is True. AllowWrite False on entry means the
''' panel already holds areas: then only the values the caller also takes without AllowWrite
''' (cheed, HubModel, UseSrgb, Tolerance, OpenEnded, datap) can change, and AllowWrite stays
''' False. OK saves the values, Cancel leaves Settings1 as it was and sets AllowWrite False.
''' FileName, AnimationWidth, AnimationHeight, naheye and ProgramType pass through unchanged.
''' </summary>
Public Class SettingsDialog

    Private _canResize As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub LoadSettings(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With WindowsApplication1.Settings1.Default
            _canResize = .AllowWrite
            WidthNumeric.Value = .Width
            HeightNumeric.Value = .Height
            ColortNumeric.Value = .colort
            MajoxNumeric.Value = .majox
            MajoyNumeric.Value = .majoy
            CardComboBox.SelectedIndex = CardComboBox.Items.IndexOf(.CARD & "")
            MajazCheckBox.Checked = .majaz
            CodeCountNumeric.Value = .CodeCount
            SpeedNumeric.Value = .speed
            ShowHintsCheckBox.Checked = .ShowHints
            InfoTextBox.Text = .InfoText
            BorderXNumeric.Value = .BorderX
            BorderYNumeric.Value = .BorderY
            BackxNumeric.Value = .backx
            BackyNumeric.Value = .backy
            HubComboBox.SelectedIndex = HubComboBox.Items.IndexOf(.HubModel & "")
            CheedNumeric.Value = .cheed
            UseSrgbCheckBox.Checked = .UseSrgb
            ToleranceNumeric.Value = CDec(.Tolerance)
            OpenEndedCheckBox.Checked = .OpenEnded
            DatapCheckBox.Checked = .datap
        End With
        For Each c As Control In New Control() {WidthNumeric, HeightNumeric, ColortNumeric, MajoxNumeric, MajoyNumeric, CardComboBox, MajazCheckBox, CodeCountNumeric, SpeedNumeric, ShowHintsCheckBox, InfoTextBox, BorderXNumeric, BorderYNumeric, BackxNumeric, BackyNumeric}
            c.Enabled = _canResize
        Next
    End Sub

    Private Sub SaveSettings(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        With WindowsApplication1.Settings1.Default
            If _canResize Then
                .Width = WidthNumeric.Value
                .Height = HeightNumeric.Value
                .colort = ColortNumeric.Value
                .majox = MajoxNumeric.Value
                .majoy = MajoyNumeric.Value
                .CARD = CardComboBox.Text
                .majaz = MajazCheckBox.Checked
                .CodeCount = CodeCountNumeric.Value
                .speed = SpeedNumeric.Value
                .ShowHints = ShowHintsCheckBox.Checked
                .InfoText = InfoTextBox.Text
                .BorderX = BorderXNumeric.Value
                .BorderY = BorderYNumeric.Value
                .backx = BackxNumeric.Value
                .backy = BackyNumeric.Value
            End If
            .HubModel = HubComboBox.Text
            .cheed = CheedNumeric.Value
            .UseSrgb = UseSrgbCheckBox.Checked
            .Tolerance = ToleranceNumeric.Value
            .OpenEnded = OpenEndedCheckBox.Checked
            .datap = DatapCheckBox.Checked
            .AllowWrite = _canResize
            .Save()
        End With
    End Sub

    Private Sub CloseSettings(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If DialogResult <> System.Windows.Forms.DialogResult.OK Then
            WindowsApplication1.Settings1.Default.AllowWrite = False
            WindowsApplication1.Settings1.Default.Save()
        End If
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
