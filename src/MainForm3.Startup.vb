' Sets up the form's state when it loads and renders and stores the frame bitmaps shown in its
' previews. On load, HandleFormLoad centers the form and calls InitializeDefaults, which fills the
' per-panel, per-panel/frame/column and per-slot arrays and creates the bitmaps shared by the ten
' slot image arrays; it then starts three timers and calls RefreshLayout. RenderPanelBitmap draws
' onto _canvasBitmap for the current panel. It draws either a one-pixel border in the dialog
' colour or a theme image tiled around all four edges, shifting that image by one column per call.
' StoreFrame, StoreDefaultFrame, CompleteStep and RefreshPreviewImages all go through
' _selectedSlot and _flagTable, which acts as each slot's frame index. The mouse-up handlers clear
' per-slot flags, and closing the form calls SaveOnClose.
Partial Public NotInheritable Class MainForm3
    Inherits Form

    ''' <summary>
    ''' Works on the panel chosen by the shared field panel. Three cases: empty theme text draws the
    ''' border, the text "0" or "False" leaves the canvas untouched, and any other text tiles a
    ''' theme image. The outer Catch swallows every exception, so a failure part-way leaves the
    ''' canvas partly drawn.
    ''' </summary>
    Function RenderPanelBitmap()
        ' Int16 counters hold the pixel products, so a cell count times scale above 32767
        ' overflows and ends the render through the outer Catch; the defaults of 8 × 32 = 256 fit.
        Dim i, j As Int16
        Try
            If ThemeComboBox.Text = vbNullString Then BackColorGroupBox.Enabled = True Else BackColorGroupBox.Enabled = False
            ' In VB a string compared to Nothing equals an empty string, so the first two tests
            ' match the same text.
            If ThemeComboBox.Text = Nothing Or ThemeComboBox.Text = vbNullString Or ThemeComboBox.Text = "0" Or ThemeComboBox.Text = "False" Then
                If ThemeComboBox.Text = vbNullString Then
                    Try
                        ' CurrentPixel is shared state that the SyncColor handlers later copy into
                        ' the selected slot's colour arrays.
                        CurrentPixel = EffectColorDialog.Color
                        j = 1
                        ' The loops count from 1 and subtract 1 to reach pixel coordinates. With
                        ' the defaults 8 cells × scale 32, the top row covers x 0..255 at y 0. If
                        ' the canvas is smaller, SetPixel throws and the inner Catch stops the
                        ' remaining edges.
                        For i = 1 To _cellWidths2(panel) * _scaleX(panel)
                            _canvasBitmap.SetPixel(i - 1, j - 1, CurrentPixel)
                        Next
                        ' Bottom edge: with 8 cells × scale 16 = 128, j becomes 128 and the row
                        ' written is y 127.
                        j = _cellHeights2(panel) * _scaleY(panel)
                        For i = 1 To _cellWidths2(panel) * _scaleX(panel)
                            _canvasBitmap.SetPixel(i - 1, j - 1, CurrentPixel)
                        Next
                        ' Left edge, column x 0, for every row of the border height.
                        i = 1
                        For j = 1 To _cellHeights2(panel) * _scaleY(panel)
                            _canvasBitmap.SetPixel(i - 1, j - 1, CurrentPixel)
                        Next
                        ' Right edge, column x = width − 1, for example 255 with the defaults.
                        i = _cellWidths2(panel) * _scaleX(panel)
                        For j = 1 To _cellHeights2(panel) * _scaleY(panel)
                            _canvasBitmap.SetPixel(i - 1, j - 1, CurrentPixel)
                        Next
                    Catch ex2 As Exception
                    End Try
                End If
            Else
                _canvasImage.Dispose()
                ' The file path is built from the startup folder, a decoded segment, the theme
                ' text and a decoded suffix. The image's width and height are kept in _clickedRow
                ' and _clickedCol and used below as the tile size.
                _canvasImage = New Bitmap(Application.StartupPath + SettingKeys.Decode(ChrW(16) & "]PM[ZM" & ChrW(16)) & ThemeComboBox.Text & SettingKeys.Decode(ChrW(17) & "]RO"))
                _clickedRow = _canvasImage.Width
                _clickedCol = _canvasImage.Height
                ' A missing file has already thrown at the constructor above, which ends the
                ' render through the outer Catch, so this branch runs only for an image that
                ' loaded.
                If IO.File.Exists(Application.StartupPath + SettingKeys.Decode(ChrW(16) & "]PM[ZM" & ChrW(16)) & ThemeComboBox.Text & SettingKeys.Decode(ChrW(17) & "]RO")) Then
                    _canvasImage.Dispose()
                    _canvasImage = New Bitmap(Application.StartupPath + SettingKeys.Decode(ChrW(16) & "]PM[ZM" & ChrW(16)) & ThemeComboBox.Text & SettingKeys.Decode(ChrW(17) & "]RO"))
                    ' Tiling runs only for images no wider than 64 and no taller than 32 pixels;
                    ' larger images are loaded but nothing is drawn.
                    If _canvasImage.Width <= 64 Then
                        If _canvasImage.Height <= 32 Then
                            ' ModeComboBox2 picks how the offset moves: "7" pins _anchorRow at 1,
                            ' empty text moves it up, and any other text moves it down.
                            If ModeComboBox2.Text <> "7" Then
                                If ModeComboBox2.Text = vbNullString Then
                                    If _anchorRow < _clickedRow Then
                                        ' In a single-line If, the colon statement belongs to the
                                        ' Else part. With _cursorRow at 0, the first call only
                                        ' raises it to 1, and every later call steps the offset.
                                        ' Example with tile width 16: _anchorRow runs 2, 3 … 16,
                                        ' and the next call resets it to 1.
                                        If _cursorRow < 1 Then _cursorRow = _cursorRow + 1 Else _cursorRow = 1 : _anchorRow = _anchorRow + 1
                                    Else
                                        _anchorRow = 1
                                    End If
                                Else
                                    If _anchorRow > 0 Then
                                        ' Moving down, the offset falls by one each call until it
                                        ' reaches 0. The next call then wraps it to width − 1, for
                                        ' example 15 for a 16-pixel tile.
                                        If _cursorRow < 1 Then _cursorRow = _cursorRow + 1 Else _cursorRow = 1 : _anchorRow = _anchorRow - 1
                                    Else
                                        _anchorRow = _clickedRow - 1
                                    End If
                                End If
                            Else
                                _anchorRow = 1
                            End If
                            ' Top edge: each tile row j is copied across the canvas in strides of
                            ' the tile width. The source column x + _anchorRow is wrapped once, so
                            ' with width 16, anchor 5 and x 12 the sum 17 reads column 1. Writes
                            ' beyond the canvas width or height are skipped.
                            For j = 0 To _clickedCol - 1
                                ' i runs up to and including the canvas width, so the last,
                                ' partial tile is cut off by the i + x check below.
                                For i = 0 To _canvasBitmap.Width Step _clickedRow
                                    For x = 0 To _clickedRow - 1
                                        Dim bm As Color
                                        If x + _anchorRow < _clickedRow Then bm = _canvasImage.GetPixel(x + _anchorRow, j) Else bm = _canvasImage.GetPixel(x + _anchorRow - _clickedRow, j)
                                        If i + x < _canvasBitmap.Width Then
                                            If j < _canvasBitmap.Height Then _canvasBitmap.SetPixel(i + x, j, bm)
                                        End If
                                    Next
                                Next
                            Next
                            ' Bottom edge: the same tile pixels are written to (W − 1 − (i + x), H
                            ' − 1 − j). The tile is rotated 180°, so it moves the opposite way on
                            ' screen from the top edge.
                            For j = 0 To _clickedCol - 1
                                For i = 0 To _canvasBitmap.Width Step _clickedRow
                                    For x = 0 To _clickedRow - 1
                                        Dim bm As Color
                                        If x + _anchorRow < _clickedRow Then bm = _canvasImage.GetPixel(x + _anchorRow, j) Else bm = _canvasImage.GetPixel(x + _anchorRow - _clickedRow, j)
                                        If i + x < _canvasBitmap.Width Then
                                            If _canvasBitmap.Height - j > 0 Then _canvasBitmap.SetPixel(_canvasBitmap.Width - (1 + i + x), _canvasBitmap.Height - 1 - j, bm)
                                        End If
                                    Next
                                Next
                            Next
                            ' Right edge: tile row j becomes column W − 1 − j and the tile runs
                            ' down in y = i + x. The i loop is still bounded by the canvas width,
                            ' and the height check skips rows past the bottom.
                            For j = 0 To _clickedCol - 1
                                For i = 0 To _canvasBitmap.Width Step _clickedRow
                                    For x = 0 To _clickedRow - 1
                                        Dim bm As Color
                                        If x + _anchorRow < _clickedRow Then bm = _canvasImage.GetPixel(x + _anchorRow, j) Else bm = _canvasImage.GetPixel(x + _anchorRow - _clickedRow, j)
                                        If i + x < _canvasBitmap.Height Then _canvasBitmap.SetPixel(_canvasBitmap.Width - 1 - j, i + x, bm)
                                    Next
                                Next
                            Next
                            ' Left edge: tile row j becomes column j and the tile runs upward from
                            ' the bottom, y = H − 1 − (i + x), again clipped to the canvas height.
                            For j = 0 To _clickedCol - 1
                                For i = 0 To _canvasBitmap.Width Step _clickedRow
                                    For x = 0 To _clickedRow - 1
                                        Dim bm As Color
                                        If x + _anchorRow < _clickedRow Then bm = _canvasImage.GetPixel(x + _anchorRow, j) Else bm = _canvasImage.GetPixel(x + _anchorRow - _clickedRow, j)
                                        If i + x < _canvasBitmap.Height Then _canvasBitmap.SetPixel(j, _canvasBitmap.Height - (1 + i + x), bm)
                                    Next
                                Next
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Ends a busy step by clearing _isGridBusy and re-enabling the controls, including the menu
    ''' that DisableStartButton turns off. The selected slot's counter is saved into _gridShortsA,
    ''' capped at 5000 (7200 becomes 5000), and the counter restarts at 1.
    ''' </summary>
    Function CompleteStep()
        _isGridBusy = False
        StatusTextLabel.Enabled = True
        FooterPanel.Enabled = True
        TopMenuStrip.Enabled = True

        If _flagTable(_selectedSlot) < 5000 Then _gridShortsA(_selectedSlot) = _flagTable(_selectedSlot) Else _gridShortsA(_selectedSlot) = 5000
        _flagTable(_selectedSlot) = 1
    End Function


    ''' <summary>
    ''' Uses _selectedSlot to pick one of the ten slot arrays and writes _outputBitmap at index
    ''' _flagTable(slot); a slot outside 1..10 writes nothing. The array holds the same Bitmap
    ''' object as _outputBitmap, so later drawing on that object shows in the stored frame.
    ''' </summary>
    Function StoreFrame()
        If _selectedSlot = 1 Then Slot1Images(_flagTable(_selectedSlot)) = _outputBitmap
        If _selectedSlot = 2 Then Slot2Images(_flagTable(_selectedSlot)) = _outputBitmap
        If _selectedSlot = 3 Then Slot3Images(_flagTable(_selectedSlot)) = _outputBitmap
        If _selectedSlot = 4 Then Slot4Images(_flagTable(_selectedSlot)) = _outputBitmap
        If _selectedSlot = 5 Then Slot5Images(_flagTable(_selectedSlot)) = _outputBitmap
        If _selectedSlot = 6 Then Slot6Images(_flagTable(_selectedSlot)) = _outputBitmap
        If _selectedSlot = 7 Then Slot7Images(_flagTable(_selectedSlot)) = _outputBitmap
        If _selectedSlot = 8 Then Slot8Images(_flagTable(_selectedSlot)) = _outputBitmap
        If _selectedSlot = 9 Then Slot9Images(_flagTable(_selectedSlot)) = _outputBitmap
        If _selectedSlot = 10 Then Slot10Images(_flagTable(_selectedSlot)) = _outputBitmap
    End Function
    ''' <summary>
    ''' Same slot selection and index as StoreFrame, but stores the Bitmap object held in
    ''' _tileBitmapB.
    ''' </summary>
    Function StoreDefaultFrame()
        If _selectedSlot = 1 Then Slot1Images(_flagTable(_selectedSlot)) = _tileBitmapB
        If _selectedSlot = 2 Then Slot2Images(_flagTable(_selectedSlot)) = _tileBitmapB
        If _selectedSlot = 3 Then Slot3Images(_flagTable(_selectedSlot)) = _tileBitmapB
        If _selectedSlot = 4 Then Slot4Images(_flagTable(_selectedSlot)) = _tileBitmapB
        If _selectedSlot = 5 Then Slot5Images(_flagTable(_selectedSlot)) = _tileBitmapB
        If _selectedSlot = 6 Then Slot6Images(_flagTable(_selectedSlot)) = _tileBitmapB
        If _selectedSlot = 7 Then Slot7Images(_flagTable(_selectedSlot)) = _tileBitmapB
        If _selectedSlot = 8 Then Slot8Images(_flagTable(_selectedSlot)) = _tileBitmapB
        If _selectedSlot = 9 Then Slot9Images(_flagTable(_selectedSlot)) = _tileBitmapB
        If _selectedSlot = 10 Then Slot10Images(_flagTable(_selectedSlot)) = _tileBitmapB
    End Function
    ''' <summary>
    ''' Advances _frameIndex2 through 1.._frameCount and wraps to 1, with 255 as an upper limit.
    ''' Example with _frameCount 3: 1 → 2 → 3 → 1.
    ''' </summary>
    Private Sub RefreshPreviewImages(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _frameIndex2 < _frameCount Then
            If _frameIndex2 < 255 Then _frameIndex2 = _frameIndex2 + 1 Else _frameIndex2 = 1
        Else
            _frameIndex2 = 1
        End If

        PointerPictureBox.Image = _bitmapSlots(_frameIndex2)

        ' Zeroes the frame index of slots 1..10, so each preview below shows element 0 of its slot
        ' array. This also resets the counters that StoreFrame and CompleteStep read, and leaves
        ' _frameIndex at 11.
        _frameIndex = 1
        Do
            _flagTable(_frameIndex) = 0
            _frameIndex = _frameIndex + 1
        Loop Until _frameIndex > 10

        ' Slots map to controls out of visual order: slots 3–5 go to ThumbnailThree, Two and One,
        ' and slots 6–10 go to ThumbnailEight down to ThumbnailFour.
        MainPreview.Image = Slot1Images(_flagTable(1))
        PreviewLarge.Image = Slot2Images(_flagTable(2))
        ThumbnailThree.Image = Slot3Images(_flagTable(3))
        ThumbnailTwo.Image = Slot4Images(_flagTable(4))
        ThumbnailOne.Image = Slot5Images(_flagTable(5))
        ThumbnailEight.Image = Slot6Images(_flagTable(6))
        ThumbnailSeven.Image = Slot7Images(_flagTable(7))
        ThumbnailSix.Image = Slot8Images(_flagTable(8))
        ThumbnailFive.Image = Slot9Images(_flagTable(9))
        ThumbnailFour.Image = Slot10Images(_flagTable(10))
    End Sub

    ''' <summary>
    ''' When custom drawing is on, copies CurrentPixel's red, green and blue into the selected
    ''' slot's three colour arrays, the same arrays InitializeDefaults fills from the saved colour;
    ''' the other two SyncColor handlers do exactly the same.
    ''' </summary>
    Private Sub SyncColorOne(ByVal sender As Object, ByVal e As System.EventArgs)

        If _customDrawEnabled Then
            _cellFlagsA(_selectedSlot) = CurrentPixel.R
            _cellFlagsB(_selectedSlot) = CurrentPixel.G
            _blueLevels(_selectedSlot) = CurrentPixel.B
        End If

    End Sub
    Private Sub SyncColorTwo(ByVal sender As Object, ByVal e As System.EventArgs)

        If _customDrawEnabled Then
            _cellFlagsA(_selectedSlot) = CurrentPixel.R
            _cellFlagsB(_selectedSlot) = CurrentPixel.G
            _blueLevels(_selectedSlot) = CurrentPixel.B
        End If

    End Sub
    Private Sub SyncColorThree(ByVal sender As Object, ByVal e As System.EventArgs)

        If _customDrawEnabled Then
            _cellFlagsA(_selectedSlot) = CurrentPixel.R
            _cellFlagsB(_selectedSlot) = CurrentPixel.G
            _blueLevels(_selectedSlot) = CurrentPixel.B
        End If

    End Sub

    ''' <summary>
    ''' Only the menu is disabled here; CompleteStep turns it back on.
    ''' </summary>
    Private Sub DisableStartButton(ByVal sender As Object, ByVal e As System.EventArgs)
        TopMenuStrip.Enabled = False
    End Sub

    Private Sub OnIdleClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Each of these mouse-up handlers clears one flag of the currently selected slot; only
    ''' OnGridMouseUp clears the form-wide _isMouseDown.
    ''' </summary>
    Private Sub OnPanelMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _cellLockFlags(_selectedSlot) = False
    End Sub

    Private Sub OnCellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _cellHoverFlags(_selectedSlot) = False
    End Sub

    Private Sub OnGridMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _isMouseDown = False
    End Sub

    Private Sub OnMarkerMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _cellSelectedFlags(_selectedSlot) = False
    End Sub

    Private Sub OnLabelMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _cellDirtyFlags(_selectedSlot) = False
    End Sub


    Private Sub HandleFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' Saving runs during FormClosing, while the form and its controls still exist.
    ''' </summary>
    Private Sub HandleFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        SaveOnClose()

    End Sub
    ''' <summary>
    ''' Sets panel, slot and page to 1 before InitializeLayout and PrepareCellTable run, and sets
    ''' them to 1 again at the end. This is needed because the loops below use the shared fields
    ''' panel and _frameIndex as counters.
    ''' </summary>
    Sub InitializeDefaults()
        ' Byte counters are enough because these loops stop at 10.
        Dim col, idx As Byte
        EffectGroupBox.Dock = DockStyle.Fill
        PreviewGroupBox.Dock = DockStyle.Fill
        EffectGroupBox.Dock = DockStyle.Fill
        ListPageGroupBox.Dock = DockStyle.Fill
        TransferGroupBox.Dock = DockStyle.Fill
        FooterPanel.Dock = DockStyle.Fill
        TransferGroupBox.Dock = DockStyle.Fill

        _selectedSlot = 1
        _activePanelAlt = 1
        _currentPage2 = 1
        panel = 1
        InitializeLayout()
        PrepareCellTable()
        panel = 1
        ' Sets defaults for panels 1..50. The 8 × 8 cells at scale 32 × 16 give RenderPanelBitmap
        ' a border of 256 × 128 pixels; file name, speed and info text come from the saved
        ' settings.
        Do
            _panelStates(panel) = 2
            _cellWidths2(panel) = 8

            _cellHeights2(panel) = 8
            _colorTones(panel) = 0
            _filePaths(panel) = WindowsApplication1.Settings1.Default.FileName
            _animSpeed(panel) = WindowsApplication1.Settings1.Default.speed
            _codeValues(panel) = 20
            _boolRowValuesA(panel) = True
            _boolRowValuesB(panel) = False
            _boolRowValuesC(panel) = False
            _borderX(panel) = 16
            _borderY(panel) = 4
            _backgroundX(panel) = 16
            _backgroundY(panel) = 4
            _animWidths(panel) = 4
            _animHeights(panel) = 4
            _lastSlot(panel) = 1
            _iconNames(panel) = WindowsApplication1.Settings1.Default.InfoText
            _lastGroup(panel) = 1
            _checkValues(panel) = 0
            _hubNames(panel) = SettingKeys.Decode("wj}" & ChrW(14) & ChrW(13))

            _cardNames(panel) = vbNullString
            _floatRowValues(panel) = 95
            _allowFlags(panel) = False
            _majazFlags(panel) = True
            _scaleX(panel) = 32
            _scaleY(panel) = 16
            PanelIsColor(panel) = False
            panel = panel + 1
        Loop Until panel > 50
        panel = 1
        work = WindowsApplication1.Settings1.Default.WorkFolder

        If IO.File.Exists(work + WindowsApplication1.Settings1.Default.nameled) Then
        Else
        End If
        ' Lists every installed font family in ProfileCombo, using the shared _frameIndex as the
        ' loop counter.
        ProfileCombo.Items.Clear()
        For _frameIndex = 0 To FontFamily.Families.Length - 1
            ProfileCombo.Items.Add(FontFamily.Families(_frameIndex).Name)
            ProfileCombo.Items.IndexOf(_frameIndex)
        Next
        ProfileCombo.Text = SettingKeys.Decode("k^WPR^")
        panel = 1
        ' Fills every panel 1..50, frame 1..50 and column 0..10, which is 50 × 50 × 11 = 27,500
        ' entries per grid. The two-dimensional _shortGrid17 and _omValues are written again with
        ' the same values on each pass over panel.
        Do
            _frameIndex = 1
            Do
                col = 0
                Do
                    _fontNames(panel, _frameIndex, col) = SettingKeys.Decode("k^WPR^")
                    _fontStyleGrid(panel, _frameIndex, col) = FontStyle.Regular

                    _colorGrid01(panel, _frameIndex, col) = Color.Red
                    _outlineColors(panel, _frameIndex, col) = Color.Red
                    _colorGrid03(panel, _frameIndex, col) = Color.Red
                    _colorGrid04(panel, _frameIndex, col) = Color.Red
                    _colorGrid05(panel, _frameIndex, col) = Color.Red
                    _colorGrid06(panel, _frameIndex, col) = Color.Red
                    _fillColors(panel, _frameIndex, col) = Color.Red
                    _accentColors(panel, _frameIndex, col) = Color.Red
                    _colorGrid09(panel, _frameIndex, col) = Color.Red
                    _colorGrid10(panel, _frameIndex, col) = Color.Red
                    _colorGrid11(panel, _frameIndex, col) = Color.Red
                    _colorGrid12(panel, _frameIndex, col) = Color.Red
                    _colorGrid13(panel, _frameIndex, col) = Color.Red
                    _colorGrid14(panel, _frameIndex, col) = Color.Red


                    _handLength(panel, _frameIndex, col) = 10


                    _anchorX2(panel, _frameIndex, col) = -20
                    _dotCount(panel, _frameIndex, col) = -40


                    _fontSpacing(panel, _frameIndex, col) = -60
                    _handTilt(panel, _frameIndex, col) = 1


                    _advanceX(panel, _frameIndex, col) = 1
                    _anchorY2(panel, _frameIndex, col) = 1
                    _advanceY(panel, _frameIndex, col) = 4
                    _shortGrid16(panel, _frameIndex, col) = 5

                    _boolGrid02(panel, _frameIndex, col) = True
                    _activeFlags(panel, _frameIndex, col) = True

                    _captionA(panel, _frameIndex, col) = ""
                    _captionB(panel, _frameIndex, col) = ""

                    _captionC(panel, _frameIndex, col) = ""
                    _imageFileName(panel, _frameIndex, col) = ""
                    _boolGrid19(panel, _frameIndex, col) = True
                    _boolGrid04(panel, _frameIndex, col) = True
                    _boolGrid13(panel, _frameIndex, col) = True
                    _stepsX(panel, _frameIndex, col) = 7
                    _frameOffsets(panel, _frameIndex, col) = 1

                    _boolGrid15(panel, _frameIndex, col) = True

                    _shortGrid17(_frameIndex, col) = 5
                    _omValues(_frameIndex, col) = 15
                    col = col + 1
                Loop Until col > 10
                _frameIndex = _frameIndex + 1
            Loop Until _frameIndex > 50
            panel = panel + 1
        Loop Until panel > 50
        ' This second pass sets only column 1 of the text and flag grids for each panel and frame.
        panel = 1
        Do
            _frameIndex = 1
            Do
                _cellLabels(panel, _frameIndex, 1) = ""
                _fieldTexts(panel, _frameIndex, 1) = ""
                _npTexts(panel, _frameIndex, 1) = ""
                _boolGrid20(panel, _frameIndex, 1) = True
                _boolGrid21(panel, _frameIndex, 1) = False
                _boolGrid22(panel, _frameIndex, 1) = False
                _captionTexts(panel, _frameIndex, 1) = ""
                _frameIndex = _frameIndex + 1
            Loop Until _frameIndex > 50
            panel = panel + 1
        Loop Until panel > 50
        ' The per-slot arrays are filled for indexes 0..10, eleven entries each, with the colour
        ' split into red, green and blue from the saved colour1.
        panel = 1
        idx = 0
        Do
            _cellWidthSpans(idx) = 14
            _cellHeightSpans(idx) = 13
            _cellWeightsA(idx) = 5
            _cellWeightsB(idx) = 3
            _cellDepthsA(idx) = 18
            _cellDepthsA(idx) = 18
            _cellDepthsB(idx) = 18
            _cellDelayTicks(idx) = 300
            _cellStepX(idx) = 1
            _cellStepY(idx) = 1
            _cellScaleFactors(idx) = 6
            _cellRotationAngles(idx) = 24
            _cellOpacityLevels(idx) = 10
            _cellSpacingValues(idx) = 6
            _cellPaletteBytes(idx) = 8
            _cellIconBytes(idx) = 8
            speed(idx) = 1
            _tileWidths(idx) = 8
            _cellHeights3(idx) = 8
            _cellFlagsA(idx) = WindowsApplication1.Settings1.Default.color1.R
            _cellFlagsB(idx) = WindowsApplication1.Settings1.Default.color1.G
            _blueLevels(idx) = WindowsApplication1.Settings1.Default.color1.B
            idx = idx + 1
        Loop Until idx > 10


        ' RenderPanelBitmap draws its border in this dialog colour, so it starts as the saved
        ' colour.
        EffectColorDialog.Color = WindowsApplication1.Settings1.Default.color1
        _selectedSlot = 1
        _frameIndex = 1
        ' For frame indexes 1..10, one 24-bit bitmap sized from slot 1 (8 × 8 by default) is
        ' shared by all ten slot arrays and _bitmapSlots. Drawing into it shows in every slot at
        ' that index until StoreFrame replaces an entry.
        Do
            _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Imaging.PixelFormat.Format24bppRgb)

            Slot1Images(_frameIndex) = _outputBitmap
            Slot2Images(_frameIndex) = _outputBitmap
            Slot3Images(_frameIndex) = _outputBitmap
            Slot4Images(_frameIndex) = _outputBitmap
            Slot5Images(_frameIndex) = _outputBitmap
            Slot6Images(_frameIndex) = _outputBitmap
            Slot7Images(_frameIndex) = _outputBitmap
            Slot8Images(_frameIndex) = _outputBitmap
            Slot9Images(_frameIndex) = _outputBitmap
            Slot10Images(_frameIndex) = _outputBitmap
            _bitmapSlots(_frameIndex) = _outputBitmap

            _frameIndex = _frameIndex + 1
        Loop Until _frameIndex > 10

        _selectedSlot = 1

        ' Slot 1's colour is set to pure red (255, 0, 0), replacing the saved colour written
        ' above.
        _cellFlagsA(_selectedSlot) = 255
        _cellFlagsB(_selectedSlot) = 0
        _blueLevels(_selectedSlot) = 0
        _frameIndex = 1
        ' Each slot's _gridShortsA starts at 1; CompleteStep later overwrites it with the capped
        ' counter.
        Do
            _gridShortsA(_frameIndex) = 1
            _frameIndex = _frameIndex + 1
        Loop Until _frameIndex > 10
        ' PrepareCellTable runs again now that the per-slot arrays and bitmaps hold their
        ' defaults.
        PrepareCellTable()
        _selectedSlot = 1
        _activePanelAlt = 1
        _currentPage2 = 1
        panel = 1
    End Sub
    ''' <summary>
    ''' The three timers are enabled only after InitializeDefaults has filled the arrays and
    ''' bitmaps; RefreshLayout runs last.
    ''' </summary>
    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        InitializeDefaults()
        AutoRefreshTimer.Enabled = True
        StatusTimer.Enabled = True
        AnimationTimer.Enabled = True
        RefreshLayout()
    End Sub



    Private Sub OnStartupIdle(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
