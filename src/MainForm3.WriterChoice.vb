' Routes a panel's output request to one of many export or render routines by testing the
' per-panel settings arrays at index panel, and also holds two UI handlers and a bitplane
' exporter. DispatchPanelAction reads _colorTones, _cardNames, _hubNames, _checkValues,
' _majazFlags and _cellWidths2 for the current panel and calls one routine per matching branch,
' usually clearing _isComplete first. OnSaveSettingsClick copies the selected slot's size into
' application settings, saves them, and shows AnimationForm modally with AnimationTimer paused.
' ExportBitplanes samples _primaryData in 16-row bands, remaps the samples through _lookupTable,
' packs up to eight bands into bytes, writes them to _outputStream and then sets _isComplete.
Partial Public Class MainForm3
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Only tone values 0 and 2 lead to any call; any other tone does nothing. The card-name tests
    ''' are separate Ifs, not ElseIf, so a card name equal to SettingKeys.Decode("") passes both
    ''' card tests of a tone and can trigger two routines in the order written.
    ''' </summary>
    Public Sub DispatchPanelAction()
        If _colorTones(panel) = 0 Then
            If _cardNames(panel) = SettingKeys.Decode("") Or _cardNames(panel) = SettingKeys.Decode("l" & ChrW(12)) Then
                ' A width of 8 goes to ExportBitplanes, which sets _isComplete only at its end; a
                ' width of 9 clears _isComplete and goes to BuildFromRawBytes.
                If _cellWidths2(panel) <= 8 Then
                    ExportBitplanes()
                Else
                    _isComplete = False
                    BuildFromRawBytes()
                End If
            End If
            If _cardNames(panel) = SettingKeys.Decode("") Or _cardNames(panel) = SettingKeys.Decode("lk") Or _cardNames(panel) = SettingKeys.Decode("|l" & ChrW(11)) Or _cardNames(panel) = SettingKeys.Decode("sl" & ChrW(11)) Or _cardNames(panel) = SettingKeys.Decode("sl" & ChrW(7)) Then
                If _hubNames(panel) = SettingKeys.Decode("wj}" & ChrW(14) & ChrW(13)) Then
                    ' There are three width bands: up to 8, 9 to 16, and above 16; a width of 12
                    ' calls ExportImage.
                    If _cellWidths2(panel) <= 8 Then
                        RenderPanelHighDensity()
                    ElseIf _cellWidths2(panel) <= 16 Then
                        ExportImage()
                    Else
                        ExportDitheredImage()
                    End If
                End If
            End If
        End If

        If _colorTones(panel) = 2 Then
            If _cardNames(panel) = SettingKeys.Decode("") Or _cardNames(panel) = SettingKeys.Decode("l" & ChrW(12)) Then
                ' Only check values 0 and 1 select a routine here; other values fall through with
                ' no call.
                If _checkValues(panel) = 0 Then
                    If _cellWidths2(panel) <= 8 Then
                        _isComplete = False
                        ExportTiles2()
                    Else
                        _isComplete = False
                        ExportDitheredBitmap3()
                    End If

                End If
                If _checkValues(panel) = 1 Then
                    If _cellWidths2(panel) <= 8 Then
                        _isComplete = False
                        ExportDitheredBitmap2()
                    Else
                        _isComplete = False
                        ExportBitmap()
                    End If

                End If

            End If
            If _cardNames(panel) = SettingKeys.Decode("") Or _cardNames(panel) = SettingKeys.Decode("lk") Or _cardNames(panel) = SettingKeys.Decode("|l" & ChrW(11)) Or _cardNames(panel) = SettingKeys.Decode("sl" & ChrW(11)) Or _cardNames(panel) = SettingKeys.Decode("sl" & ChrW(7)) Then
                If _hubNames(panel) = SettingKeys.Decode("wj}" & ChrW(14) & ChrW(13)) Then
                    If _checkValues(panel) = 0 Then
                        ' When the _majazFlags entry is True, ExportTiles3 or RenderFrame is
                        ' chosen by width alone, the same for check value 0 and 1.
                        If _majazFlags(panel) = False Then
                            If _cellWidths2(panel) <= 8 Then
                                _isComplete = False
                                DecodeFrame()
                            Else
                                _isComplete = False
                                ExportImage2()
                            End If

                        Else
                            If _cellWidths2(panel) <= 8 Then
                                _isComplete = False
                                ExportTiles3()
                            Else
                                _isComplete = False
                                RenderFrame()
                            End If
                        End If


                    End If
                    If _checkValues(panel) = 1 Then
                        If _majazFlags(panel) = False Then
                            If _cellWidths2(panel) <= 8 Then
                                _isComplete = False
                                EncodeToStream()
                            Else
                                _isComplete = False
                                BuildDitheredOutput()
                            End If
                        Else
                            If _cellWidths2(panel) <= 8 Then
                                _isComplete = False
                                ExportTiles3()
                            Else
                                _isComplete = False
                                RenderFrame()
                            End If
                        End If

                    End If
                End If

                ' Unlike the branches above, these hub branches call their routine without
                ' clearing _isComplete first.
                If _hubNames(panel) = SettingKeys.Decode("") Then
                    If _cellWidths2(panel) <= 10 Then

                        RenderPanelLowDensity()

                    Else
                        DitherImage()

                    End If

                End If


                If _hubNames(panel) = SettingKeys.Decode("wj}" & ChrW(8) & ChrW(10)) Then
                    ' The split point here is 5, not the 10 used for the empty hub name, so a
                    ' width of 7 calls ProcessImage under this hub but RenderPanelLowDensity under
                    ' the other.
                    If _cellWidths2(panel) <= 5 Then
                        RenderPanelLowDensity()

                    Else
                        ProcessImage()

                    End If


                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the selected slot on the current page has cell kind 1; for any other kind the
    ''' click does nothing.
    ''' </summary>
    Private Sub OnSaveSettingsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            RefreshTimer.Enabled = True
            ' Size comes from the slot's edges: a left edge of 10 and a right edge of 74 give a
            ' width of 64, and the height is bottom minus originY in the same way.
            _animWidths(panel) = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
            _animHeights(panel) = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)
            _lastSlot(panel) = _selectedSlot
            WindowsApplication1.Settings1.Default.AnimationWidth = _animWidths(panel)
            WindowsApplication1.Settings1.Default.AnimationHeight = _animHeights(panel)
            WindowsApplication1.Settings1.Default.naheye = CByte(_lastSlot(panel))
            ' Stores whatever _lastGroup holds for this panel, since this handler does not set it;
            ' CByte throws OverflowException for slot or group values above 255.
            WindowsApplication1.Settings1.Default.ProgramType = CByte(_lastGroup(panel))
            WindowsApplication1.Settings1.Default.majaz = _majazFlags(panel)
            WindowsApplication1.Settings1.Default.panel = CStr(panel)
            ' Settings are persisted before the dialog opens, so the values written above are on
            ' disk while AnimationForm is shown.
            WindowsApplication1.Settings1.Default.Save()
            ' AnimationTimer is off only while the modal dialog is open; ScanSavedFiles runs after
            ' the dialog closes and before the timer restarts, while RefreshTimer stays enabled
            ' throughout.
            AnimationTimer.Enabled = False
            Dim demo As New AnimationForm
            demo.ShowDialog()
            ScanSavedFiles()
            AnimationTimer.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Pressing the mouse on the content panel leaves only the effect group visible among these
    ''' four groups, then redraws the editor view.
    ''' </summary>
    Private Sub OnMouseShowPanels(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ContentPanel.MouseDown
        EffectGroupBox.Visible = True
        PreviewGroupBox.Visible = False
        TransferGroupBox.Visible = False
        ListPageGroupBox.Visible = False

        RefreshEditorView()
    End Sub

    Private Sub OnIdleTick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnIdleChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    Public Function ExportBitplanes()
        _outputBitmap = _sourceBitmap
        ' VB array bounds are inclusive, so each band has 4097 entries while the loops use indices
        ' 0 to 4095.
        Dim band0(4096), band1(4096), band2(4096), band3(4096), band4(4096), band5(4096), band6(4096), band7(4096) As Short
        Dim color(8192, 12) As Byte
        Dim c(8192, 12) As Byte
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0

        ' _blockRow is reused here as the row stride, treating each row as width*3 bytes with no
        ' row padding.
        _blockRow = _outputBitmap.Width * 3
        _blockColumn = 0
        ' 256 columns of 16 rows give exactly 4096 samples at index column*16 plus row.
        ' _sampleIndex advances even for columns past the bitmap width, so those samples stay
        ' zero.
        Do Until _blockColumn > 255
            _blockRow2 = 0
            Do Until _blockRow2 > 15
                If _blockColumn < _outputBitmap.Width Then

                    ColumnOffset = _blockColumn * 3
                    ' Row 15 minus _blockRow2 reads each band bottom-up, and +2 takes the third
                    ' byte of the pixel; for width 64, column 2 and _blockRow2 0, the index is 6 +
                    ' 15*192 + 2 = 2888.
                    band0(_sampleIndex) = _primaryData(ColumnOffset + (15 - _blockRow2) * _blockRow + 2)
                    ' Each further band covers the next 16 rows and is read only if the bitmap is
                    ' tall enough; missing bands stay zero.
                    If _outputBitmap.Height > 16 Then
                        band1(_sampleIndex) = _primaryData(ColumnOffset + (31 - _blockRow2) * _blockRow + 2)
                    End If
                    If _outputBitmap.Height > 32 Then
                        band2(_sampleIndex) = _primaryData(ColumnOffset + (47 - _blockRow2) * _blockRow + 2)
                    End If
                    If _outputBitmap.Height > 48 Then
                        band3(_sampleIndex) = _primaryData(ColumnOffset + (63 - _blockRow2) * _blockRow + 2)
                    End If
                    If _outputBitmap.Height > 64 Then
                        band4(_sampleIndex) = _primaryData(ColumnOffset + (79 - _blockRow2) * _blockRow + 2)
                    End If
                    If _outputBitmap.Height > 80 Then
                        band5(_sampleIndex) = _primaryData(ColumnOffset + (95 - _blockRow2) * _blockRow + 2)

                    End If
                    If _outputBitmap.Height > 96 Then
                        band6(_sampleIndex) = _primaryData(ColumnOffset + (111 - _blockRow2) * _blockRow + 2)

                    End If
                    If _outputBitmap.Height > 112 Then
                        band7(_sampleIndex) = _primaryData(ColumnOffset + (127 - _blockRow2) * _blockRow + 2)
                    End If
                End If

                _sampleIndex = _sampleIndex + 1
                _blockRow2 = _blockRow2 + 1
            Loop
            _blockColumn = _blockColumn + 1
        Loop
        _blockRow = 0
        ' Every sample, including the zero-filled ones, is replaced by its _lookupTable entry, so
        ' empty positions become _lookupTable(0).
        Do Until _blockRow >= 4096
            band0(_blockRow) = _lookupTable(band0(_blockRow))
            band1(_blockRow) = _lookupTable(band1(_blockRow))
            band2(_blockRow) = _lookupTable(band2(_blockRow))
            band3(_blockRow) = _lookupTable(band3(_blockRow))
            band4(_blockRow) = _lookupTable(band4(_blockRow))
            band5(_blockRow) = _lookupTable(band5(_blockRow))
            band6(_blockRow) = _lookupTable(band6(_blockRow))
            band7(_blockRow) = _lookupTable(band7(_blockRow))

            _blockRow = _blockRow + 1
        Loop

        ColumnOffset = 0
        ' Only color is cleared; c is a freshly allocated array, so its untouched entries are
        ' already zero.
        Do Until ColumnOffset >= 12
            _blockRow2 = 0
            Do Until _blockRow2 >= 4096


                color(_blockRow2, ColumnOffset) = 0
                _blockRow2 = _blockRow2 + 1
            Loop
            ColumnOffset = ColumnOffset + 1
        Loop
        Dim bitMasks(10) As Integer

        Dim plane As Integer = 0
        bitMasks(0) = 1
        bitMasks(1) = 2
        bitMasks(2) = 4
        bitMasks(3) = 8
        bitMasks(4) = 16
        bitMasks(5) = 32
        bitMasks(6) = 64
        bitMasks(7) = 128
        bitMasks(8) = 256
        bitMasks(9) = 512
        bitMasks(10) = 1024


        Dim y As Short
        ' With BackupCheck on, 11 bit planes are built: the byte for plane p holds bit p of band k
        ' at bit position k, so band0 with bit 3 set adds 1 to plane 3.
        If BackupCheck.Checked = True Then
            _blockRow2 = 0
            Do Until _blockRow2 >= 4096

                plane = 0
                Do Until plane > 10
                    If (band0(_blockRow2) And bitMasks(plane)) <> 0 Then color(_blockRow2, plane) += 1
                    If (band1(_blockRow2) And bitMasks(plane)) <> 0 Then color(_blockRow2, plane) += 2

                    If (band2(_blockRow2) And bitMasks(plane)) <> 0 Then color(_blockRow2, plane) += 4
                    If (band3(_blockRow2) And bitMasks(plane)) <> 0 Then color(_blockRow2, plane) += 8
                    If (band4(_blockRow2) And bitMasks(plane)) <> 0 Then color(_blockRow2, plane) += 16

                    If (band5(_blockRow2) And bitMasks(plane)) <> 0 Then color(_blockRow2, plane) += 32
                    If (band6(_blockRow2) And bitMasks(plane)) <> 0 Then color(_blockRow2, plane) += 64
                    If (band7(_blockRow2) And bitMasks(plane)) <> 0 Then color(_blockRow2, plane) += 128

                    plane += 1
                Loop

                _blockRow2 += 1
            Loop

            ' Samples are moved to the end of each 4096-byte plane: a width of 64 gives 1024
            ' samples and y = 3072, so bytes 0 to 3071 are zero. This needs a width of at most
            ' 256, or y goes negative.
            y = 4096 - (_outputBitmap.Width * 16)

            plane = 0
            Do Until plane > 10
                _blockColumn = 0

                Do Until _blockColumn >= _outputBitmap.Width * 16


                    c(_blockColumn + y, plane) = (color(_blockColumn, plane))

                    _blockColumn += 1
                Loop

                plane += 1
            Loop

            plane = 0

            ' Output is plane by plane, 11 planes of 4096 bytes, for 45056 bytes in total.
            Do Until plane > 10
                _blockRow = 0

                Do Until _blockRow >= 4096
                    _outputStream.WriteByte(c(_blockRow, plane))
                    _blockRow += 1
                Loop

                plane += 1
            Loop
        Else


            ' Without BackupCheck, each band becomes a single bit set when its remapped value
            ' exceeds 50; band0 at 51 and band3 at 200 give 1 + 8 = 9.
            _blockRow2 = 0
            Do Until _blockRow2 >= 4096
                If band0(_blockRow2) > 50 Then color(_blockRow2, 0) += 1
                If band1(_blockRow2) > 50 Then color(_blockRow2, 0) += 2
                If band2(_blockRow2) > 50 Then color(_blockRow2, 0) += 4
                If band3(_blockRow2) > 50 Then color(_blockRow2, 0) += 8
                If band4(_blockRow2) > 50 Then color(_blockRow2, 0) += 16
                If band5(_blockRow2) > 50 Then color(_blockRow2, 0) += 32
                If band6(_blockRow2) > 50 Then color(_blockRow2, 0) += 64
                If band7(_blockRow2) > 50 Then color(_blockRow2, 0) += 128
                _blockRow2 += 1
            Loop

            plane = 0
            _blockColumn = 0

            ' Only plane 0 is filled, with the same right alignment as above, and exactly 4096
            ' bytes are written.
            Do Until _blockColumn >= _outputBitmap.Width * 16

                c(_blockColumn + (4096 - _outputBitmap.Width * 16), plane) = (color(_blockColumn, plane))

                _blockColumn += 1
            Loop

            plane = 0
            _blockRow = 0
            Do Until _blockRow >= 4096
                _outputStream.WriteByte(c(_blockRow, plane))
                _blockRow += 1

            Loop
        End If

        ' Set only after every byte has been written; an exception earlier leaves _isComplete as
        ' it was.
        _isComplete = True
    End Function
End Class
