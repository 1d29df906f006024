' Handles the panel options actions of the main form. Choosing a file runs the dialog, reads a
' channel number from the last characters of the chosen name, and only with a nonzero channel
' enables the send group and opens the transfer file. Saving a level packs two per-panel flags and
' the number combo value into one byte of the current frame in the shared `_buffer`, then enables
' the auto timer. Configuring copies the current panel's values into
' `WindowsApplication1.Settings1`, shows the settings dialog, and reads values back, so the
' settings store carries data between the form's per-panel arrays and the dialog.
Partial Public NotInheritable Class MainForm3
	Inherits System.Windows.Forms.Form


	Private Sub OnBrowseClick(ByVal d As Object, ByVal e As EventArgs) Handles SelectButton.Click
		' The send group stays disabled until a nonzero channel is parsed below, so cancelling the
		' dialog or picking a name that does not parse leaves it off.
		SendGroupBox.Enabled = False
		Try
		    ScanDialog.Filter = "Your"
		Catch ex As ArgumentException
		    ' The hidden filter is no filter string here: the dialog then lists every file.
		End Try
		If (ScanDialog.ShowDialog = DialogResult.OK) Then
			' Reset before parsing so that a channel from an earlier pick cannot carry over into a
			' name that matches nothing. `_fileName` keeps the chosen path.
			_channelId = 0
			_fileName = ScanDialog.FileName
			' The channel is read from the tail of the name. The last four characters must each
			' equal a character returned by `SettingKeys.GetText`; the fifth from the end gives
			' the units digit and the sixth the tens. Example: a fifth character matching
			' `GetText(ChrW(12))` sets 3, and a sixth matching `GetText(ChrW(11))` adds 40, giving
			' 43.
			If ScanDialog.FileName(ScanDialog.FileName.Length - 1) = SettingKeys.GetText("{") Then
				If ScanDialog.FileName(ScanDialog.FileName.Length - 2) = SettingKeys.GetText("z") Then
					If ScanDialog.FileName(ScanDialog.FileName.Length - 3) = SettingKeys.GetText("s") Then
						If ScanDialog.FileName(ScanDialog.FileName.Length - 4) = SettingKeys.GetText(ChrW(17)) Then
							' A fifth-from-last character equal to `GetText("c")` is not parsed as
							' a digit; it goes to the Else branch, which shows the warning.
							If Not ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText("c") Then
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(14)) Then _channelId = 1
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(13)) Then _channelId = 2
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(12)) Then _channelId = 3
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(11)) Then _channelId = 4
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(10)) Then _channelId = 5
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(9)) Then _channelId = 6
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(8)) Then _channelId = 7
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(7)) Then _channelId = 8
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(6)) Then _channelId = 9
								' The Else belongs to this single-line If. A match on the
								' `ChrW(15)` character forces 0. Otherwise a channel that is still
								' 0 means none of the units characters above matched, and a
								' warning is shown.
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(15)) Then _channelId = 0 Else If _channelId = 0 Then MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
								' When the sixth-from-last character equals `GetText("c")`, the
								' name carries only a units digit, so channels 1 to 9 pass through
								' the Else branch without a tens value.
								If Not ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText("c") Then
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(15)) Then MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(14)) Then _channelId += 10
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(13)) Then _channelId += 20
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(12)) Then _channelId += 30
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(11)) Then _channelId += 40
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(10)) Then _channelId += 50
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(9)) Then _channelId += 60
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(8)) Then _channelId += 70
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(7)) Then _channelId += 80
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(6)) Then _channelId += 90
									' A tens character outside the `ChrW(14)` to `ChrW(6)` set
									' adds nothing. A total under 10 therefore marks a two-digit
									' name whose tens position did not match.
									If _channelId < 10 Then MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
								Else
									' With only a units digit, the `ChrW(15)` character would
									' leave channel 0, so it is warned about here as well as at
									' the final check.
									If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(15)) Then MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
								End If
							Else
								MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
							End If
						End If
					End If
				End If
			End If
			' Same units-and-tens parse as above, with a second set of `GetText` characters for
			' the last three positions. The fourth to sixth positions are compared against the
			' same characters as in the first block.
			If ScanDialog.FileName(ScanDialog.FileName.Length - 1) = SettingKeys.GetText("[") Then
				If ScanDialog.FileName(ScanDialog.FileName.Length - 2) = SettingKeys.GetText("Z") Then
					If ScanDialog.FileName(ScanDialog.FileName.Length - 3) = SettingKeys.GetText("S") Then
						If ScanDialog.FileName(ScanDialog.FileName.Length - 4) = SettingKeys.GetText(ChrW(17)) Then
							If Not ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText("c") Then
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(14)) Then _channelId = 1
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(13)) Then _channelId = 2
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(12)) Then _channelId = 3
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(11)) Then _channelId = 4
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(10)) Then _channelId = 5
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(9)) Then _channelId = 6
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(8)) Then _channelId = 7
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(7)) Then _channelId = 8
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(6)) Then _channelId = 9
								If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(15)) Then _channelId = 0 Else If _channelId = 0 Then MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
								If Not ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText("c") Then
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(15)) Then MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(14)) Then _channelId += 10
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(13)) Then _channelId += 20
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(12)) Then _channelId += 30
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(11)) Then _channelId += 40
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(10)) Then _channelId += 50
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(9)) Then _channelId += 60
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(8)) Then _channelId += 70
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(7)) Then _channelId += 80
									If ScanDialog.FileName(ScanDialog.FileName.Length - 6) = SettingKeys.GetText(ChrW(6)) Then _channelId += 90
									If _channelId < 10 Then MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
								Else
									If ScanDialog.FileName(ScanDialog.FileName.Length - 5) = SettingKeys.GetText(ChrW(15)) Then MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
								End If
							Else
								MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
							End If
						End If
					End If
				End If
			End If
			' Both statements after Else run only for a nonzero channel: the send group is enabled
			' and `OpenTransferFile` is called. Channel 0 only shows the warning.
			If _channelId = 0 Then MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) Else SendGroupBox.Enabled = True : OpenTransferFile()
		End If
		' `_phase` is reset whether the dialog was confirmed or cancelled.
		_phase = 0
	End Sub

	Private Sub OnSkipClick(ByVal d As Object, ByVal e As EventArgs)
	End Sub

	Private Sub OnCancelClick(ByVal d As Object, ByVal e As EventArgs)
	End Sub

	''' <summary>
	''' Rewrites one control byte of the current frame, and only while `WaitLabel` is empty. Bit 7
	''' takes `_boolRowValuesB` and bit 6 takes `_boolRowValuesC` of the current panel. Bits 4 and 5
	''' keep their old values, and the low nibble receives the inverted level.
	''' </summary>
	Private Sub OnSaveLevelClick(ByVal d As Object, ByVal e As EventArgs) Handles SetButton.Click
		If WaitLabel.Text = "" Then
			' The byte sits at offset 5 from the frame start held in
			' `_frameShorts(_currentIndex)`, so both arrays must be in step with `_buffer`.
			Dim zz As Byte = _buffer(_frameShorts(_currentIndex) + 5)
			If _boolRowValuesB(panel) Then zz = zz Or 128 Else zz = zz And (127)
			If _boolRowValuesC(panel) Then zz = zz Or 64 Else zz = zz And (191)
			' Clears the low nibble so the new level does not mix with the old one when ORed in.
			zz = zz And 240
			' The level is stored inverted. Example: combo text "3" gives 15 - 3 = 12. An old byte
			' of 0x35 with B set and C clear becomes 0xB5, then 0xB0 after the mask, then 0xBC.
			' Empty text gives `Val` 0 and stores 15. "20" gives -5, and the And 15 mask keeps 11.
			zz = zz Or ((15 - Val(NumberComboBox.Text)) And 15)
			_buffer(_frameShorts(_currentIndex) + 5) = zz
			' The UI thread is blocked for 40 ms before `AutoTimer` is enabled.
			System.Threading.Thread.Sleep(40)
			AutoTimer.Enabled = True
		End If
	End Sub

	''' <summary>
	''' Values are pushed to the settings store and saved before the dialog opens, and are read back
	''' after it closes, so the dialog only ever sees this panel's values through the settings.
	''' </summary>
	Private Sub OnConfigureClick(ByVal d As Object, ByVal e As EventArgs) Handles OptionsMenuItem.Click
		Dim z As Boolean
		' Scans an 11 by 11 grid of `_cellKinds` for this panel. The inner loop uses the
		' `_frameIndex` field itself as its counter, so that field holds 11 after this method
		' runs.
		For j As Integer = 0 To 10
			For _frameIndex = 0 To 10
				If _cellKinds(panel, j, _frameIndex) > 0 Then z = True
			Next
		Next
		' Any cell kind above 0 makes the flag False. It is pushed as AllowWrite below and read
		' again after the dialog. A panel with such cells takes the layout values back only if
		' AllowWrite is True when the dialog closes.
		If z Then _allowFlags(panel) = False Else _allowFlags(panel) = True
		WindowsApplication1.Settings1.Default.Save()
		WindowsApplication1.Settings1.Default.Width = _cellWidths2(panel)
		WindowsApplication1.Settings1.Default.Height = _cellHeights2(panel)
		WindowsApplication1.Settings1.Default.colort = _colorTones(panel)
		WindowsApplication1.Settings1.Default.FileName = _filePaths(panel)
		WindowsApplication1.Settings1.Default.speed = _animSpeed(panel)
		WindowsApplication1.Settings1.Default.CodeCount = _codeValues(panel)
		WindowsApplication1.Settings1.Default.ShowHints = _boolRowValuesA(panel)
		WindowsApplication1.Settings1.Default.OpenEnded = _boolRowValuesB(panel)
		WindowsApplication1.Settings1.Default.datap = _boolRowValuesC(panel)
		WindowsApplication1.Settings1.Default.BorderX = _borderX(panel)
		WindowsApplication1.Settings1.Default.BorderY = _borderY(panel)
		WindowsApplication1.Settings1.Default.backx = _backgroundX(panel)
		WindowsApplication1.Settings1.Default.backy = _backgroundY(panel)
		WindowsApplication1.Settings1.Default.AnimationWidth = _animWidths(panel)
		WindowsApplication1.Settings1.Default.AnimationHeight = _animHeights(panel)
		WindowsApplication1.Settings1.Default.naheye = _lastSlot(panel)
		WindowsApplication1.Settings1.Default.InfoText = _iconNames(panel)
		WindowsApplication1.Settings1.Default.ProgramType = _lastGroup(panel)
		WindowsApplication1.Settings1.Default.cheed = _checkValues(panel)
		WindowsApplication1.Settings1.Default.HubModel = _hubNames(panel)
		WindowsApplication1.Settings1.Default.CARD = _cardNames(panel)
		WindowsApplication1.Settings1.Default.Tolerance = _floatRowValues(panel)
		WindowsApplication1.Settings1.Default.AllowWrite = _allowFlags(panel)
		WindowsApplication1.Settings1.Default.majaz = _majazFlags(panel)
		WindowsApplication1.Settings1.Default.majox = _scaleX(panel)
		WindowsApplication1.Settings1.Default.majoy = _scaleY(panel)
		WindowsApplication1.Settings1.Default.UseSrgb = PanelIsColor(panel)
		WindowsApplication1.Settings1.Default.Save()
		' `ShowDialog` is modal, so the read-back below runs only after the user closes the
		' settings dialog.
		Dim u As New Global.___zalroto.SettingsDialog
		u.ShowDialog()
		' Layout fields are copied back only under AllowWrite. The cell table is then rebuilt,
		' both combo boxes are cleared, the panel state is set to 1, and the effect group is shown
		' in place of the preview, transfer and list page groups.
		If WindowsApplication1.Settings1.Default.AllowWrite Then
			_cellWidths2(panel) = WindowsApplication1.Settings1.Default.Width
			_cellHeights2(panel) = WindowsApplication1.Settings1.Default.Height
			_colorTones(panel) = WindowsApplication1.Settings1.Default.colort
			_filePaths(panel) = WindowsApplication1.Settings1.Default.FileName
			_animSpeed(panel) = WindowsApplication1.Settings1.Default.speed
			_codeValues(panel) = WindowsApplication1.Settings1.Default.CodeCount
			_boolRowValuesA(panel) = WindowsApplication1.Settings1.Default.ShowHints
			_borderX(panel) = WindowsApplication1.Settings1.Default.BorderX
			_borderY(panel) = WindowsApplication1.Settings1.Default.BorderY
			_backgroundX(panel) = WindowsApplication1.Settings1.Default.backx
			_backgroundY(panel) = WindowsApplication1.Settings1.Default.backy
			_animWidths(panel) = WindowsApplication1.Settings1.Default.AnimationWidth
			_animHeights(panel) = WindowsApplication1.Settings1.Default.AnimationHeight
			_lastSlot(panel) = WindowsApplication1.Settings1.Default.naheye
			_iconNames(panel) = WindowsApplication1.Settings1.Default.InfoText
			_lastGroup(panel) = WindowsApplication1.Settings1.Default.ProgramType
			_cardNames(panel) = WindowsApplication1.Settings1.Default.CARD
			_allowFlags(panel) = WindowsApplication1.Settings1.Default.AllowWrite
			_majazFlags(panel) = WindowsApplication1.Settings1.Default.majaz
			_scaleX(panel) = WindowsApplication1.Settings1.Default.majox
			_scaleY(panel) = WindowsApplication1.Settings1.Default.majoy
			PrepareCellTable()
			ThemeComboBox.Text = ""
			ModeComboBox2.Text = ""
			_panelStates(panel) = 1
			RefreshLayout()
			EffectGroupBox.Visible = True
			PreviewGroupBox.Visible = False
			TransferGroupBox.Visible = False
			ListPageGroupBox.Visible = False
			NewToolButton.Enabled = True
		End If
		' These six values are read back whether or not AllowWrite was set, so they always follow
		' the settings store after the dialog.
		_checkValues(panel) = WindowsApplication1.Settings1.Default.cheed
		_hubNames(panel) = WindowsApplication1.Settings1.Default.HubModel
		PanelIsColor(panel) = WindowsApplication1.Settings1.Default.UseSrgb
		_floatRowValues(panel) = WindowsApplication1.Settings1.Default.Tolerance
		_boolRowValuesB(panel) = WindowsApplication1.Settings1.Default.OpenEnded
		_boolRowValuesC(panel) = WindowsApplication1.Settings1.Default.datap
		' Only a tolerance strictly above 60 takes the high path: 61 calls `ApplyHighTolerance`,
		' while 60 calls `ApplyLowTolerance`.
		If _floatRowValues(panel) > 60 Then ApplyHighTolerance() Else ApplyLowTolerance()
	End Sub
End Class
