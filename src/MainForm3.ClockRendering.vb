' Renders the clock face for the selected slot of the current page into a 24-bit bitmap and stores
' it as that slot's first image. RefreshPanel reads the slot's settings from arrays indexed by
' panel, page and slot, copies them into the editor controls, and works out the x positions for
' the text columns. It then builds the face in layers: an optional background picture, tick and
' dot rings, three hands, time digits and several caption strings. Each layer goes to
' CaptureMaskB. The shared _primaryData buffer is cleared before the layers are drawn and copied
' into the bitmap's pixels after them, so the clearing, the layering and the copy must happen in
' that order.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public NotInheritable Class MainForm3
    Inherits Form

    ''' <summary>
    ''' Syncs the editor controls with the selected slot and redraws it. Every rendering step
    ''' depends on _cellKinds being 2 for that slot. For other kinds the method only updates _baseX,
    ''' sets the visibility of the width controls, clears _primaryData and stops RefreshTimer2.
    ''' </summary>
    Public Sub RefreshPanel()
        ' _baseX is the base column that every later text position adds to, so it is refreshed
        ' from _stepsX before anything else reads it. CShort throws OverflowException if the value
        ' falls outside the Short range.
        _baseX(_currentPage2, _selectedSlot) = CShort(_stepsX(panel, _currentPage2, _selectedSlot))

        Try

        Catch ex As Exception

        End Try
        ' The width spinner and its label are shown by default and hidden only by the loop below,
        ' so each call starts from the visible state.
        WidthSpin.Visible = True
        StatusLabel4.Visible = True
        Dim i As Integer

        ' The loop variable is the field _frameIndex, so after the loop that field holds 11. The
        ' controls are hidden if any of slots 1 to 10 on this page has kind 1 and a _gridShortsA
        ' count above 1. The single-line If puts both assignments under the condition.
        For _frameIndex = 1 To 10
            If _cellKinds(panel, _currentPage2, _frameIndex) = 1 And _gridShortsA(_frameIndex) > 1 Then WidthSpin.Visible = False : StatusLabel4.Visible = False
        Next
        ' Zeroes every byte of _primaryData before any layer is drawn. At the end these bytes are
        ' copied straight into the bitmap, so any byte left untouched between here and there ends
        ' up 0.
        For i = 0 To _primaryData.Length - 1
            _primaryData(i) = 0
        Next

        ' Stops RefreshTimer2 for the duration of the redraw. Nothing in this method turns it back
        ' on.
        RefreshTimer2.Enabled = False

        ' Everything from here to the end, including storing the finished image, runs only for
        ' cells of kind 2.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            ' Tests the Bold bit with a mask rather than equality, so a style such as Bold or
            ' Italic still highlights this button. The later position formulas use exact equality
            ' instead.
            If (_fontStyleGrid(panel, _currentPage2, _selectedSlot) And FontStyle.Bold) <> 0 Then
                ApplyButton3.BackColor = Color.CornflowerBlue
            Else
                ApplyButton3.BackColor = Color.Azure
            End If
            ' Italic is tested the same masked way, so both buttons can be highlighted at once.
            If (_fontStyleGrid(panel, _currentPage2, _selectedSlot) And FontStyle.Italic) <> 0 Then

                OkButton.BackColor = Color.CornflowerBlue
            Else
                OkButton.BackColor = Color.Azure
            End If

            ' Loads the slot's flags into the checkboxes and radios. Several of these controls are
            ' read back later in this method, for example VerifyCheckBox and ShowBordersCheckBox
            ' as render flags, so this assignment has to come before the drawing.
            EnableCheckBox.Checked = _boolGrid02(panel, _currentPage2, _selectedSlot)
            BackupCheckBox.Checked = _boolGrid03(panel, _currentPage2, _selectedSlot)
            VerifyCheckBox.Checked = _boolGrid04(panel, _currentPage2, _selectedSlot)
            ShowBordersCheckBox.Checked = _boolGrid05(panel, _currentPage2, _selectedSlot)
            ConfirmCheckBox.Checked = _boolGrid06(panel, _currentPage2, _selectedSlot)
            LoggingCheckBox.Checked = _boolGrid07(panel, _currentPage2, _selectedSlot)
            CompressCheckBox.Checked = _boolGrid08(panel, _currentPage2, _selectedSlot)
            ShowGridCheckBox.Checked = _boolGrid09(panel, _currentPage2, _selectedSlot)
            AutoSaveCheckBox.Checked = _boolGrid10(panel, _currentPage2, _selectedSlot)
            SecondaryRadio.Checked = _boolGrid13(panel, _currentPage2, _selectedSlot)
            PrimaryRadio.Checked = _boolGrid14(panel, _currentPage2, _selectedSlot)
            ImportRadio.Checked = _boolGrid15(panel, _currentPage2, _selectedSlot)
            ExportRadio.Checked = _boolGrid16(panel, _currentPage2, _selectedSlot)
            ' NumericUpDown.Value throws ArgumentOutOfRangeException if a stored value lies
            ' outside the control's Minimum and Maximum. The stored grids must therefore stay
            ' within the ranges the controls allow.
            WidthNumeric2.Value = _handLength(panel, _currentPage2, _selectedSlot)
            DepthNumeric.Value = _handWidth(panel, _currentPage2, _selectedSlot)
            CountNumeric.Value = _handOffset(panel, _currentPage2, _selectedSlot)
            HeightNumeric2.Value = _handTilt(panel, _currentPage2, _selectedSlot)
            ScaleNumeric.Value = _labelShift(panel, _currentPage2, _selectedSlot)
            BackupCountNumeric.Value = _anchorX2(panel, _currentPage2, _selectedSlot)
            ThreadsNumeric.Value = _advanceX(panel, _currentPage2, _selectedSlot)
            OffsetYNumeric.Value = _anchorY2(panel, _currentPage2, _selectedSlot)
            HeightNumeric.Value = _glyphWidth(panel, _currentPage2, _selectedSlot)
            WidthNumeric.Value = _advanceY(panel, _currentPage2, _selectedSlot)
            OffsetXNumeric.Value = _glyphHeight(panel, _currentPage2, _selectedSlot)
            RetryNumeric.Value = _dotSize(panel, _currentPage2, _selectedSlot)
            TimeoutNumeric.Value = _dotCount(panel, _currentPage2, _selectedSlot)
            OffsetNumeric.Value = _fontSize(panel, _currentPage2, _selectedSlot)
            LimitNumeric.Value = _fontSpacing(panel, _currentPage2, _selectedSlot)
            ' The caption values also decide, further down, which text layers get drawn. Here they
            ' are only shown in the combo boxes.
            FormatComboBox.Text = _captionA(panel, _currentPage2, _selectedSlot)
            ProfileComboBox.Text = _captionB(panel, _currentPage2, _selectedSlot)
            ModeComboBox.Text = _captionC(panel, _currentPage2, _selectedSlot)
            FontComboBox.Text = _imageFileName(panel, _currentPage2, _selectedSlot)
            ProfileCombo.Text = _fontNames(panel, _currentPage2, _selectedSlot)
            MarksCheckBox.Checked = _boolGrid19(panel, _currentPage2, _selectedSlot)
            InvertCheckBox.Checked = _boolGrid11(panel, _currentPage2, _selectedSlot)
            ' This line and the next read index 1 instead of _selectedSlot, so these two controls
            ' always show slot 1's values on the current page.
            EnableCheck.Checked = _boolGrid18(panel, _currentPage2, 1)

            ' WidthSpin was hidden above when some slot matched the kind-1 test, but its value is
            ' still set here.
            WidthSpin.Value = _shortGrid16(panel, _currentPage2, 1)
            ' The same _boolGrid04 flag picks which combo's text is rendered in the _boolGrid08
            ' layer below. Only the visible combo's text is drawn.
            If _boolGrid04(panel, _currentPage2, _selectedSlot) Then
                StyleComboBox.Visible = False
                EncodingComboBox.Visible = True
            Else
                StyleComboBox.Visible = True
                EncodingComboBox.Visible = False
            End If

            ' All three bitmaps share one size: ((right·sx) − (left·sx)) \ sx, where \ is integer
            ' division. For example, right 100, left 20 and _scaleX2 2 give (200 − 40) \ 2 = 80
            ' pixels wide. _sourceBitmap receives the final pixels, and the other two are working
            ' surfaces.
            _sourceBitmap = New Bitmap(((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2, ((_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2) - (_originY(panel, _currentPage2, _selectedSlot) * _scaleY2)) \ _scaleY2, Imaging.PixelFormat.Format24bppRgb)
            _scratchBitmap02 = New Bitmap(((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2, ((_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2) - (_originY(panel, _currentPage2, _selectedSlot) * _scaleY2)) \ _scaleY2, Imaging.PixelFormat.Format24bppRgb)
            _scratchBitmap03 = New Bitmap(((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2, ((_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2) - (_originY(panel, _currentPage2, _selectedSlot) * _scaleY2)) \ _scaleY2, Imaging.PixelFormat.Format24bppRgb)
            ' An optional background picture is drawn first when _boolGrid02 is set, so the rings,
            ' hands and text are layered after it.
            If _boolGrid02(panel, _currentPage2, _selectedSlot) Then
                ' The picture step is skipped when the stored file name equals
                ' SettingKeys.Decode(""). The same comparison is used throughout to test whether a
                ' caption is set.
                If _imageFileName(panel, _currentPage2, _selectedSlot) <> SettingKeys.Decode("") Then
                    ' The path is built from the application's startup folder, two decoded
                    ' fragments around the stored name, and the file name itself. If the file does
                    ' not exist, the whole picture step is skipped.
                    If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath + SettingKeys.Decode(ChrW(16) & "]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _selectedSlot) + SettingKeys.Decode(ChrW(17) & "]RO")) = True Then
                        _scratchBitmap02 = New Bitmap(System.Windows.Forms.Application.StartupPath + SettingKeys.Decode(ChrW(16) & "]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _selectedSlot) + SettingKeys.Decode(ChrW(17) & "]RO"))
                        ' Pictures wider or taller than 1024 pixels are loaded but never drawn.
                        ' Either way they are disposed below.
                        If _scratchBitmap02.Width <= 1024 Then
                            If _scratchBitmap02.Height <= 1024 Then
                                ' The picture is scaled into _scratchBitmap03, which has the
                                ' slot's size, so the loaded file's own dimensions do not change
                                ' the face's size.
                                Dim gfx As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(_scratchBitmap03)
                                ' With Integer operands, / yields a Double, so the ratio keeps its
                                ' fraction. A 64×64 file drawn into 128×128 gives 2.0 on each
                                ' axis, and a 200-wide file drawn into 80 gives 0.4.
                                Dim ratioX As Single = _scratchBitmap03.Width / _scratchBitmap02.Width
                                Dim ratioY As Single = _scratchBitmap03.Height / _scratchBitmap02.Height
                                gfx.ResetTransform()
                                gfx.ScaleTransform(ratioX, ratioY)
                                Dim shiftX As Single = (_scratchBitmap03.Width / _scratchBitmap02.Width) * (_scratchBitmap03.Width / _scratchBitmap02.Width)
                                Dim shiftY As Single = (_scratchBitmap03.Height / _scratchBitmap02.Height) * (_scratchBitmap03.Height / _scratchBitmap02.Height)
                                gfx.TranslateTransform(-shiftX, -shiftY, MatrixOrder.Append)
                                ' The drawing point (ratioX, ratioY) is put through the scale,
                                ' then the appended translation by (−shiftX, −shiftY). With the
                                ' 2.0 example, the point maps to 2·2 − 4 = 0, so the picture lands
                                ' at the top-left corner.
                                gfx.DrawImage(_scratchBitmap02, ratioX, ratioY)
                                ' Only the scaled copy is passed on. The loaded file bitmap itself
                                ' never reaches CaptureMaskB.
                                CaptureMaskB(_scratchBitmap03)
                            End If
                        End If
                        ' Disposing here releases the loaded file bitmap whether or not it passed
                        ' the size check. _scratchBitmap02 is reassigned by every later layer.
                        _scratchBitmap02.Dispose()
                    End If
                End If
            End If

            ' Exact equality means only a style of Bold alone or Strikeout alone takes the wider
            ' spacing, with constants 25 and 50. Combined styles such as Bold or Italic fall to
            ' the narrower branch, with 21 and 42.
            If _fontStyleGrid(panel, _currentPage2, _selectedSlot) = FontStyle.Bold Or _fontStyleGrid(panel, _currentPage2, _selectedSlot) = FontStyle.Strikeout Then
                ' Second text column. With a _handLength of 20 and a _baseX of 0: (10·2) + 25 +
                ' 20/4 = 50. The / gives a Double, and CShort rounds half to even, so a length of
                ' 22 gives 24 + 25 + 5.5 = 54.5, which becomes 54.
                _altBaseX(_currentPage2, _selectedSlot) = CShort((((_handLength(panel, _currentPage2, _selectedSlot) - 10) * 2) + 25) + (_handLength(panel, _currentPage2, _selectedSlot) / 4) + _baseX(_currentPage2, _selectedSlot))
                _altBaseY(_currentPage2, _selectedSlot) = CShort((((_handLength(panel, _currentPage2, _selectedSlot) - 10) * 4) + 50) + (_handLength(panel, _currentPage2, _selectedSlot) / 2) + _baseX(_currentPage2, _selectedSlot))

            Else
                ' The narrow variant of the same formula. A length of 20 with a _baseX of 0 gives
                ' 20 + 21 + 5 = 46 here, and (10·4) + 42 + 10 = 92 on the next line.
                _altBaseX(_currentPage2, _selectedSlot) = CShort((((_handLength(panel, _currentPage2, _selectedSlot) - 10) * 2) + 21) + (_handLength(panel, _currentPage2, _selectedSlot) / 4) + _baseX(_currentPage2, _selectedSlot))
                _altBaseY(_currentPage2, _selectedSlot) = CShort((((_handLength(panel, _currentPage2, _selectedSlot) - 10) * 4) + 42) + (_handLength(panel, _currentPage2, _selectedSlot) / 2) + _baseX(_currentPage2, _selectedSlot))
            End If

            ' _rowStateB and _baseY get exactly the same values as _altBaseX and _altBaseY above.
            ' The time digits use the alt pair, and the caption blocks use this pair.
            If _fontStyleGrid(panel, _currentPage2, _selectedSlot) = FontStyle.Bold Or _fontStyleGrid(panel, _currentPage2, _selectedSlot) = FontStyle.Strikeout Then
                _rowStateB(_currentPage2, _selectedSlot) = CShort((((_handLength(panel, _currentPage2, _selectedSlot) - 10) * 2) + 25) + (_handLength(panel, _currentPage2, _selectedSlot) / 4) + _baseX(_currentPage2, _selectedSlot))
                _baseY(_currentPage2, _selectedSlot) = CShort((((_handLength(panel, _currentPage2, _selectedSlot) - 10) * 4) + 50) + (_handLength(panel, _currentPage2, _selectedSlot) / 2) + _baseX(_currentPage2, _selectedSlot))

            Else
                _rowStateB(_currentPage2, _selectedSlot) = CShort((((_handLength(panel, _currentPage2, _selectedSlot) - 10) * 2) + 21) + (_handLength(panel, _currentPage2, _selectedSlot) / 4) + _baseX(_currentPage2, _selectedSlot))
                _baseY(_currentPage2, _selectedSlot) = CShort((((_handLength(panel, _currentPage2, _selectedSlot) - 10) * 4) + 42) + (_handLength(panel, _currentPage2, _selectedSlot) / 2) + _baseX(_currentPage2, _selectedSlot))
            End If

            ' Reads the clock once, so every hand and digit in this frame shows the same instant
            ' even if a second boundary passes while drawing.
            Dim clock As DateTime = DateTime.Now
            ' The rings and hands are drawn only when _boolGrid02 is set, the same flag that
            ' enables the background picture.
            If _boolGrid02(panel, _currentPage2, _selectedSlot) Then
                ' Tick and dot rings are an optional part of that layer, drawn before the hands so
                ' the hands are layered after them.
                If _boolGrid19(panel, _currentPage2, _selectedSlot) Then
                    _scratchBitmap02 = DrawTickRing(((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2, ((_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2) - (_originY(panel, _currentPage2, _selectedSlot) * _scaleY2)) \ _scaleY2, _glyphWidth(panel, _currentPage2, _selectedSlot), _glyphHeight(panel, _currentPage2, _selectedSlot), _accentColors(panel, _currentPage2, _selectedSlot))
                    CaptureMaskB(_scratchBitmap02)
                    _scratchBitmap02 = DrawDotRing(((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2, ((_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2) - (_originY(panel, _currentPage2, _selectedSlot) * _scaleY2)) \ _scaleY2, _anchorY2(panel, _currentPage2, _selectedSlot), _advanceY(panel, _currentPage2, _selectedSlot), _colorGrid09(panel, _currentPage2, _selectedSlot))
                    CaptureMaskB(_scratchBitmap02)
                End If



                ' DrawSecondHand is passed hours·5 + minutes/12, a 0–119 position on a 60-step
                ' dial. At 14:30 that is 70 + 2.5 = 72.5, and CByte rounds half to even, giving
                ' 72. At 23:59 it is about 119.9, giving 120, which still fits in a Byte.
                _scratchBitmap02 = DrawSecondHand(((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2 - 1, ((_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2) - (_originY(panel, _currentPage2, _selectedSlot) * _scaleY2)) \ _scaleY2 - 1, 2, 2, 0, _colorGrid05(panel, _currentPage2, _selectedSlot), CByte((clock.Hour * 5) + (clock.Minute / 12)))
                CaptureMaskB(_scratchBitmap02)


                ' DrawMinuteHand is passed the minute, 0–59. Each hand gets the slot size minus 1
                ' and its own colour grid.
                _scratchBitmap02 = DrawMinuteHand(((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2 - 1, ((_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2) - (_originY(panel, _currentPage2, _selectedSlot) * _scaleY2)) \ _scaleY2 - 1, 1, 1, 0, _colorGrid06(panel, _currentPage2, _selectedSlot), CByte(clock.Minute))
                CaptureMaskB(_scratchBitmap02)

                ' DrawHourHand is drawn only when _captionC equals SettingKeys.Decode(""), and it
                ' is passed the current second.
                If _captionC(panel, _currentPage2, _selectedSlot) = SettingKeys.Decode("") Then
                    _scratchBitmap02 = DrawHourHand(((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2 - 1, ((_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2) - (_originY(panel, _currentPage2, _selectedSlot) * _scaleY2)) \ _scaleY2 - 1, 0, 0, 0, _fillColors(panel, _currentPage2, _selectedSlot), CByte(clock.Second))
                    CaptureMaskB(_scratchBitmap02)
                End If
            End If


            ' The digital readout has two or three two-digit fields, depending on _captionB. All
            ' fields share the same y position (_anchorX2 + _frameOffsets) and the same
            ' _outlineColors.
            If _boolGrid07(panel, _currentPage2, _selectedSlot) Then
                ' The hour value lives in a Byte. DateTime.Hour is 0–23, so the implicit
                ' conversion always fits.
                Dim sec As Byte = clock.Hour
                ' Unless _boolGrid11 is set, hours above 12 are folded back: 13 becomes 1 and 23
                ' becomes 11. Midnight stays 0 and noon stays 12, because only values over 12 are
                ' reduced.
                If Not _boolGrid11(panel, _currentPage2, _selectedSlot) Then
                    If clock.Hour > 12 Then sec = clock.Hour - 12
                End If

                _scratchBitmap02 = New Bitmap(((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2, ((_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2) - (_originY(panel, _currentPage2, _selectedSlot) * _scaleY2)) \ _scaleY2, Imaging.PixelFormat.Format24bppRgb)

                ' The two digits come from tens and units joined as text, so 7 renders as "07".
                ' The hour field starts at _baseX + _labelShift, and a decoded separator is
                ' appended.
                _scratchBitmap02 = RenderTextBitmapBySlot(_baseX(_currentPage2, _selectedSlot) + _labelShift(panel, _currentPage2, _selectedSlot), (_anchorX2(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot)), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (sec \ 10 & sec Mod 10) & SettingKeys.Decode(ChrW(5)), _outlineColors(panel, _currentPage2, _selectedSlot), _boolGrid03(panel, _currentPage2, _selectedSlot))
                CaptureMaskB(_scratchBitmap02)
                ' With _captionB equal to SettingKeys.Decode(""), three fields are drawn: hours,
                ' minutes with a separator, then seconds. Otherwise only hours and minutes are
                ' drawn, and the minutes carry no separator.
                If _captionB(panel, _currentPage2, _selectedSlot) = SettingKeys.Decode("") Then
                    ' Minutes sit at the second column, _altBaseX + _advanceX + _labelShift.
                    ' _altBaseX must be computed above before this runs.
                    _scratchBitmap02 = RenderTextBitmapBySlot(_altBaseX(_currentPage2, _selectedSlot) + _advanceX(panel, _currentPage2, _selectedSlot) + _labelShift(panel, _currentPage2, _selectedSlot), (_anchorX2(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot)), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _
                                (((clock.Minute) \ 10 & (clock.Minute) Mod 10) & SettingKeys.Decode(ChrW(5))), _outlineColors(panel, _currentPage2, _selectedSlot), _boolGrid03(panel, _currentPage2, _selectedSlot))
                    CaptureMaskB(_scratchBitmap02)

                    ' Seconds use _altBaseY plus twice _advanceX. A length of 20, a _baseX of 0
                    ' and an _advanceX of 5 put them at 92 + 10 = 102 on the narrow spacing.
                    _scratchBitmap02 = RenderTextBitmapBySlot(_altBaseY(_currentPage2, _selectedSlot) + _advanceX(panel, _currentPage2, _selectedSlot) * 2 + _labelShift(panel, _currentPage2, _selectedSlot), (_anchorX2(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot)), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _
                                (((clock.Second) \ 10 & (clock.Second) Mod 10)), _outlineColors(panel, _currentPage2, _selectedSlot), _boolGrid03(panel, _currentPage2, _selectedSlot))
                    CaptureMaskB(_scratchBitmap02)
                Else
                    ' When minutes are the last field, they are drawn without a trailing
                    ' separator.
                    _scratchBitmap02 = RenderTextBitmapBySlot(_altBaseX(_currentPage2, _selectedSlot) + _advanceX(panel, _currentPage2, _selectedSlot) + _labelShift(panel, _currentPage2, _selectedSlot), (_anchorX2(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot)), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _
                              (((clock.Minute) \ 10 & (clock.Minute) Mod 10)), _outlineColors(panel, _currentPage2, _selectedSlot), _boolGrid03(panel, _currentPage2, _selectedSlot))
                    CaptureMaskB(_scratchBitmap02)
                End If
            End If

            ' A text line from whichever combo is currently visible. Its render flag is read from
            ' VerifyCheckBox, which was loaded from _boolGrid04 earlier in this call.
            If _boolGrid08(panel, _currentPage2, _selectedSlot) Then
                ' The Encoding combo is the visible one when _boolGrid04 is set, which matches the
                ' visibility chosen above.
                If _boolGrid04(panel, _currentPage2, _selectedSlot) Then

                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseX(_currentPage2, _selectedSlot) + _dotSize(panel, _currentPage2, _selectedSlot), (_dotCount(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot)), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), EncodingComboBox.Text, _colorGrid03(panel, _currentPage2, _selectedSlot), VerifyCheckBox.Checked)
                Else
                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseX(_currentPage2, _selectedSlot) + _dotSize(panel, _currentPage2, _selectedSlot), (_dotCount(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot)), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), StyleComboBox.Text, _colorGrid03(panel, _currentPage2, _selectedSlot), VerifyCheckBox.Checked)
                End If
                For i = 0 To (((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) - (_leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2)) \ _scaleX2) - 1

                    CaptureMaskB(_scratchBitmap02)
                Next
            End If
            ' The caption layer draws five blocks of three strings each. The columns are _baseX,
            ' _rowStateB and _baseY, offset by _handWidth and _handTilt, and all sit at the same y
            ' position. Every block tests the same _captionA condition, so either all five run in
            ' order or none does.
            If _boolGrid09(panel, _currentPage2, _selectedSlot) Then
                Dim txt As String
                ' The suffix appended to most strings in the blocks below is chosen by the
                ' _boolGrid13 flag, the value loaded into SecondaryRadio.
                If _boolGrid13(panel, _currentPage2, _selectedSlot) Then txt = SettingKeys.Decode(ChrW(16)) Else txt = SettingKeys.Decode(ChrW(18))
                ' The third string of each block uses twice _handTilt, so the spacing between the
                ' three columns grows with the tilt value.
                If _captionA(panel, _currentPage2, _selectedSlot) = SettingKeys.Decode("") Then

                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseX(_currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_rowStateB(_currentPage2, _selectedSlot) + _handTilt(panel, _currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseY(_currentPage2, _selectedSlot) + _handTilt(panel, _currentPage2, _selectedSlot) * 2 + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(6) & ChrW(13))), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                End If

                If _captionA(panel, _currentPage2, _selectedSlot) = SettingKeys.Decode("") Then
                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseX(_currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_rowStateB(_currentPage2, _selectedSlot) + _handTilt(panel, _currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseY(_currentPage2, _selectedSlot) + _handTilt(panel, _currentPage2, _selectedSlot) * 2 + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(14) & ChrW(12) & ChrW(6) & ChrW(13))), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                End If
                If _captionA(panel, _currentPage2, _selectedSlot) = SettingKeys.Decode("") Then
                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseX(_currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(6) & ChrW(13)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_rowStateB(_currentPage2, _selectedSlot) + _handTilt(panel, _currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseY(_currentPage2, _selectedSlot) + _handTilt(panel, _currentPage2, _selectedSlot) * 2 + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14))), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)
                End If

                If _captionA(panel, _currentPage2, _selectedSlot) = SettingKeys.Decode("") Then
                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseX(_currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(14) & ChrW(12) & ChrW(6) & ChrW(13))) & txt, _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    ' In this block and the next, the second and third strings also move right by
                    ' _handLength plus 12 and plus 10 respectively.
                    _scratchBitmap02 = RenderTextBitmapBySlot(_rowStateB(_currentPage2, _selectedSlot) + _handLength(panel, _currentPage2, _selectedSlot) + 12 + _handTilt(panel, _currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), (_handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot)), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseY(_currentPage2, _selectedSlot) + _handLength(panel, _currentPage2, _selectedSlot) + 10 + _handTilt(panel, _currentPage2, _selectedSlot) * 2 + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14))), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)
                End If

                If _captionA(panel, _currentPage2, _selectedSlot) = SettingKeys.Decode("") Then
                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseX(_currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(13) & ChrW(15) & ChrW(14) & ChrW(12))) & txt, _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_rowStateB(_currentPage2, _selectedSlot) + _handLength(panel, _currentPage2, _selectedSlot) + 12 + _handTilt(panel, _currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), (_handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot)), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseY(_currentPage2, _selectedSlot) + _handLength(panel, _currentPage2, _selectedSlot) + 10 + _handTilt(panel, _currentPage2, _selectedSlot) * 2 + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14))), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)
                End If

                If _captionA(panel, _currentPage2, _selectedSlot) = SettingKeys.Decode("") Then
                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseX(_currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_rowStateB(_currentPage2, _selectedSlot) + _handTilt(panel, _currentPage2, _selectedSlot) + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(15) & ChrW(14)) & txt), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)

                    _scratchBitmap02 = RenderTextBitmapBySlot(_baseY(_currentPage2, _selectedSlot) + _handTilt(panel, _currentPage2, _selectedSlot) * 2 + _handWidth(panel, _currentPage2, _selectedSlot), _handOffset(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(13) & ChrW(15) & ChrW(14) & ChrW(12))), _colorGrid01(panel, _currentPage2, _selectedSlot), ShowBordersCheckBox.Checked)
                    CaptureMaskB(_scratchBitmap02)
                End If


            End If
            ' A single free-text line made of a decoded prefix, the current PathTextBox text and a
            ' suffix. The suffix is chosen by _boolGrid15, the value loaded into ImportRadio.
            If _boolGrid10(panel, _currentPage2, _selectedSlot) Then
                Dim txt As String
                If _boolGrid15(panel, _currentPage2, _selectedSlot) Then txt = SettingKeys.Decode("|") Else txt = SettingKeys.Decode("y")
                Dim textX As Short
                ' textX is a Short, so the sum is converted implicitly. A total outside the Short
                ' range throws OverflowException.
                textX = (_baseX(_currentPage2, _selectedSlot) + _fontSize(panel, _currentPage2, _selectedSlot))
                ' This line uses the stored _boolGrid06 flag directly. Other layers read their
                ' flag from a checkbox instead.
                _scratchBitmap02 = RenderTextBitmapBySlot(textX, (_fontSpacing(panel, _currentPage2, _selectedSlot) + _frameOffsets(panel, _currentPage2, _selectedSlot)), _handLength(panel, _currentPage2, _selectedSlot), _handLength(panel, _currentPage2, _selectedSlot), (SettingKeys.Decode(ChrW(20)) & PathTextBox.Text & txt), _colorGrid04(panel, _currentPage2, _selectedSlot), _boolGrid06(panel, _currentPage2, _selectedSlot))
                CaptureMaskB(_scratchBitmap02)

            End If
            Dim mapFormat As PixelFormat
            mapFormat = PixelFormat.Format24bppRgb

            ' Locks the whole _sourceBitmap in its own 24-bit format, so the raw bytes are three
            ' per pixel in rows padded to 4 bytes.
            Dim mapRect As New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
            Dim mapData As System.Drawing.Imaging.BitmapData = _sourceBitmap.LockBits(mapRect, System.Drawing.Imaging.ImageLockMode.ReadWrite, mapFormat)
            Dim ptr As IntPtr = mapData.Scan0
            ' For 24-bit rows, the padding per row equals width Mod 4. A 5-pixel row is 15 bytes
            ' and pads to 16, which is 1 = 5 Mod 4. A 6-pixel row is 18 bytes and pads to 20,
            ' which is 2. The total is therefore the padded row size times the height.
            Dim totalSize As Integer = ((_sourceBitmap.Width * _sourceBitmap.Height) * 3) + ((_sourceBitmap.Width Mod 4) * _sourceBitmap.Height)
            Dim numArray As Byte() = New Byte(totalSize - 1) {}
            ' The buffer is first read from the bitmap, so any bytes the loop below does not
            ' overwrite keep the bitmap's own contents.
            System.Runtime.InteropServices.Marshal.Copy(ptr, numArray, 0, totalSize)
            Dim n As Integer
            ' Copies _primaryData into the raw buffer three bytes at a time, walking straight
            ' through the row padding. _primaryData must be at least as long as the buffer, minus
            ' its last few bytes, or the indexing throws.
            For n = 0 To numArray.Length - 4 Step 3

                numArray(n) = _primaryData(n)
                numArray(n + 1) = _primaryData(n + 1)
                numArray(n + 2) = _primaryData(n + 2)
            Next
            ' Writing the buffer back before UnlockBits is what puts the composed pixels into
            ' _sourceBitmap. Unlocking without this copy would leave the bitmap blank.
            System.Runtime.InteropServices.Marshal.Copy(numArray, 0, ptr, totalSize)
            _sourceBitmap.UnlockBits(mapData)
            ' This repeats the kind-2 test of the outer block, so inside it the test always
            ' passes.
            If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
                ' Stores the finished bitmap as frame 0 of the matching slot list and sets that
                ' slot's _gridShortsA count to 1, the array the visibility loop at the top
                ' compares against 1. Slots outside 1 to 10 are not stored. The next call assigns
                ' a new Bitmap to _sourceBitmap, so the stored frame is not overwritten.
                If _selectedSlot = 1 Then _gridShortsA(_selectedSlot) = 1 : Slot1Images(0) = _sourceBitmap
                If _selectedSlot = 2 Then _gridShortsA(_selectedSlot) = 1 : Slot2Images(0) = _sourceBitmap
                If _selectedSlot = 3 Then _gridShortsA(_selectedSlot) = 1 : Slot3Images(0) = _sourceBitmap
                If _selectedSlot = 4 Then _gridShortsA(_selectedSlot) = 1 : Slot4Images(0) = _sourceBitmap
                If _selectedSlot = 5 Then _gridShortsA(_selectedSlot) = 1 : Slot5Images(0) = _sourceBitmap
                If _selectedSlot = 6 Then _gridShortsA(_selectedSlot) = 1 : Slot6Images(0) = _sourceBitmap
                If _selectedSlot = 7 Then _gridShortsA(_selectedSlot) = 1 : Slot7Images(0) = _sourceBitmap
                If _selectedSlot = 8 Then _gridShortsA(_selectedSlot) = 1 : Slot8Images(0) = _sourceBitmap
                If _selectedSlot = 9 Then _gridShortsA(_selectedSlot) = 1 : Slot9Images(0) = _sourceBitmap
                If _selectedSlot = 10 Then _gridShortsA(_selectedSlot) = 1 : Slot10Images(0) = _sourceBitmap
            End If
        End If
    End Sub
End Class
