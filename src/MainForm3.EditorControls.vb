Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' AutoRefreshTimer: draws the page background and border into the board image, then shows
    ''' it on the canvas together with each area's picture.
    ''' </summary>
    Private Sub RefreshBoardCanvas(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoRefreshTimer.Tick
        Dim shown As Bitmap = _loadedBitmap
        RenderPreviewImages()
        ' RenderPreviewImages loads the next frame of an animated background on every tick:
        ' when there is none, the set starts again at its first frame.
        If BackgroundRadio3.Checked And (_loadedBitmap Is shown Or _animationMode = Byte.MaxValue) Then _animationMode = 0
        RenderPanelBitmap()
        RefreshPreviewImages(sender, e)
    End Sub

#Region "page schedule and speed"
    Private Sub SetPeriodOne(ByVal sender As Object, ByVal e As System.EventArgs) Handles PeriodCheck1.CheckedChanged
        PeriodStart1.Enabled = PeriodCheck1.Checked
        PeriodEnd1.Enabled = PeriodCheck1.Checked
    End Sub

    Private Sub SetPeriodTwo(ByVal sender As Object, ByVal e As System.EventArgs) Handles PeriodCheck2.CheckedChanged
        PeriodStart2.Enabled = PeriodCheck2.Checked
        PeriodEnd2.Enabled = PeriodCheck2.Checked
    End Sub

    Private Sub SetPeriodThree(ByVal sender As Object, ByVal e As System.EventArgs) Handles PeriodCheck3.CheckedChanged
        PeriodStart3.Enabled = PeriodCheck3.Checked
        PeriodEnd3.Enabled = PeriodCheck3.Checked
    End Sub

    Private Sub SetSpeedSchedule(ByVal sender As Object, ByVal e As System.EventArgs) Handles VariableSpeedRadio.CheckedChanged
        If VariableSpeedRadio.Checked = True Then
            SpeedScheduleGroupBox.Enabled = True
        Else
            SpeedScheduleGroupBox.Enabled = False
        End If
    End Sub
#End Region

#Region "area position and size"
    ''' <summary>
    ''' The text area's X/Y/W/H spins: RefreshLayout2 applies them or puts back a value that
    ''' leaves the board (which comes through here again), and the clock area's spins show the
    ''' same edges, as every other place that loads them does.
    ''' </summary>
    Private Sub ApplyAreaSpins(ByVal sender As Object, ByVal e As System.EventArgs) Handles LimitSpin.ValueChanged, CountSpin.ValueChanged, TimeoutSpin.ValueChanged, RetrySpin.ValueChanged
        If _suppressUpdate Then Exit Sub
        RefreshLayout2()
        _suppressUpdate = True
        PathSpin.Value = LimitSpin.Value
        ThresholdSpin.Value = CountSpin.Value
        SuffixSpin.Value = TimeoutSpin.Value
        PrefixSpin.Value = RetrySpin.Value
        _suppressUpdate = False
    End Sub

    ''' <summary>
    ''' The clock area's X/Y/W/H spins: RefreshLayout2 works on the text area's spins, so the
    ''' values go through them and what it keeps comes back.
    ''' </summary>
    Private Sub ApplyClockSpins(ByVal sender As Object, ByVal e As System.EventArgs) Handles PathSpin.ValueChanged, ThresholdSpin.ValueChanged, SuffixSpin.ValueChanged, PrefixSpin.ValueChanged
        If _suppressUpdate Then Exit Sub
        _suppressUpdate = True
        LimitSpin.Value = PathSpin.Value
        CountSpin.Value = ThresholdSpin.Value
        TimeoutSpin.Value = SuffixSpin.Value
        RetrySpin.Value = PrefixSpin.Value
        _suppressUpdate = False
        ApplyAreaSpins(sender, e)
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then RefreshTimer2.Enabled = True
    End Sub
#End Region

#Region "clock settings"
    Private Sub SetBoldOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton3.Click
        _fontStyleGrid(panel, _currentPage2, _selectedSlot) = _fontStyleGrid(panel, _currentPage2, _selectedSlot) Xor FontStyle.Bold
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetItalicOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        _fontStyleGrid(panel, _currentPage2, _selectedSlot) = _fontStyleGrid(panel, _currentPage2, _selectedSlot) Xor FontStyle.Italic
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetFontName(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileCombo.SelectedIndexChanged
        _fontNames(panel, _currentPage2, _selectedSlot) = ProfileCombo.Text
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetFaceImage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontComboBox.TextChanged
        _imageFileName(panel, _currentPage2, _selectedSlot) = FontComboBox.Text
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetMarksOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarksCheckBox.CheckedChanged
        _boolGrid19(panel, _currentPage2, _selectedSlot) = MarksCheckBox.Checked
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetDigitsOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoggingCheckBox.CheckedChanged
        _boolGrid07(panel, _currentPage2, _selectedSlot) = LoggingCheckBox.Checked
        If _boolGrid07(panel, _currentPage2, _selectedSlot) = True Then
            AdvancedGroupBox.Enabled = True
        Else
            AdvancedGroupBox.Enabled = False
        End If
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetPageOption(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableCheck.CheckedChanged
        _boolGrid18(panel, _currentPage2, 1) = EnableCheck.Checked
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetPageDuration(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthSpin.ValueChanged
        _shortGrid16(panel, _currentPage2, 1) = Convert.ToInt16(WidthSpin.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
#End Region
End Class
