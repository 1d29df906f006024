' SaveFile asks for a target path, recreates the file and writes a fixed-layout binary header into
' _outputStream. The header is built from the per-panel arrays indexed by panel and from the
' schedule controls on the form, followed by 807 bytes of _inputBuffer and a closing &H37 byte. It
' then disables the form and starts EffectTimer1 or WaitTimer, leaving the stream open with
' _writeOffset at zero. LoadSettingsFromFile, run from the menu item and the toolbar button, reads
' a chosen file through ReadProjectFile. It stores the file's folder and name parts in Settings1,
' then clears the tree and the panel, page and frame arrays before InitializeDefaults and
' StatusTimer run. Both methods use the shared fields panel and _frameIndex as loop counters, so
' their values change across calls.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SaveFile resets this to False at its start.
    ''' </summary>
    Dim _busy As Boolean
    ''' <summary>
    ''' SaveFile resets this to 0 at its start.
    ''' </summary>
    Dim _phase2 As Byte

    ''' <summary>
    ''' panel must already index valid entries of every per-panel array read here, and _selectedSlot
    ''' must index _tileWidths; the method does not close _outputStream on its success path.
    ''' </summary>
    Private Sub SaveFile()

        ' Reset on every call so an earlier save's choice does not carry over; only the width,
        ' height and card-name branch below can set it back to True.
        _useAlternateSource = False

        _busy = False
        _phase2 = 0

        Dim useExt As Boolean
        Dim enabledNow As Boolean
        Dim ll As Byte
        Dim e As Boolean
        Dim g As Byte
        Dim i As Byte
        Dim twa As Byte
        Dim cnn As Byte
        Dim yrt As Byte
        Dim ytrn As Byte
        Dim yuio As Byte
        Dim cm As String
        Dim cp As Long
        Dim uaa As Long
        Dim ex As Exception
        Dim n As Short
        Dim tg As DateTime

        ' The suggested file name is _defaultStep followed by a suffix chosen by the panel's card
        ' name; _defaultStep grows by one after each confirmed dialog, so after saving with 3 the
        ' next proposal starts with 4.
        If _cardNames(panel) = SettingKeys.bem("|l" + Chr(11)) Then
            SaveDialog.Filter = SettingKeys.bem("")
            SaveDialog.FileName = CStr(_defaultStep) + SettingKeys.bem(Chr(17) + "L^R")
        Else
            SaveDialog.Filter = SettingKeys.bem("")
            SaveDialog.FileName = CStr(_defaultStep) + SettingKeys.bem(Chr(17) + "SZ[")
        End If

        ' A cancelled dialog goes to the Else branch at the end, which restores the toolbar,
        ' menus, footer and progress bar without touching any file.
        If SaveDialog.ShowDialog = DialogResult.OK Then
            MainToolStrip.Enabled = False
            _defaultStep += 1
            StatusTextLabel.Text = SettingKeys.bem("")
            cm = SaveDialog.FileName
            Try
                ' The file is deleted first because FileMode.OpenOrCreate does not truncate, so an
                ' older, longer file would otherwise keep its trailing bytes after the new header.
                System.IO.File.Delete(cm)
                _outputStream = New FileStream(cm, IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)
            Catch ex
                ' If opening fails, the UI is restored exactly as on cancel and the method returns
                ' before any byte is written.
                MessageBox.Show(SettingKeys.bem("pshkjh3hf98y6euo,cn"), SettingKeys.bem("niri7464oo"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ShowVisiblePieces()
                FooterPanel.Enabled = True
                MainToolStrip.Enabled = True
                WaitTimer.Enabled = False
                TopMenuStrip.Enabled = True
                _currentStep = 1
                LoadProgress.Visible = False
                Me.Enabled = True
                Return
            End Try

            ' The header starts with four bytes of 120; every later field is written at a fixed
            ' position, so adding or removing a write shifts all following offsets.
            _outputStream.WriteByte(120)
            _outputStream.WriteByte(120)
            _outputStream.WriteByte(120)
            _outputStream.WriteByte(120)
            ' _cellHeights2 * 16 is written low byte first: a height of 20 gives 320, stored as 64
            ' then 1; the product must stay below 65536 or CByte throws OverflowException.
            _outputStream.WriteByte(CByte((_cellHeights2(panel) * 16) Mod 256))
            _outputStream.WriteByte(CByte((_cellHeights2(panel) * 16) \ 256))
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            ' Width up to 8 writes 1, anything wider writes 2.
            If _cellWidths2(panel) <= 8 Then
                _outputStream.WriteByte(1)
            Else
                _outputStream.WriteByte(2)
            End If
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            ' CByte throws OverflowException if _codeValues(panel) is outside 0 to 255.
            _outputStream.WriteByte(CByte(_codeValues(panel)))
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            ' The flag is inverted: a checked BackupCheck writes 0, unchecked writes 1.
            If BackupCheck.Checked = True Then
                _outputStream.WriteByte(0)
            Else
                _outputStream.WriteByte(1)
            End If
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            ' g keeps the original _intervalLevel because the scan below may force it to 1; it is
            ' restored right after its value is packed into ll.
            g = _intervalLevel
            _frameIndex = 1
            ' Scans frames 1 to 10 of the current page; e becomes True if any frame has kind 2,
            ' and e later drives the size offset, the twa flags and which timer starts.
            Do
                If _cellKinds(panel, _currentPage2, _frameIndex) = 2 Then
                    e = True
                    If _autoFill = True Then _intervalLevel = 1
                End If
                _frameIndex += 1
            Loop While _frameIndex <= 10
            ' _currentMark is raised by one only for this product and lowered again at once, so cp
            ' is (_currentMark + 1) times 4096 or 8192. With _currentMark 3, width 12 and the
            ' second hub branch, this gives 4 * 8192 = 32768.
            _currentMark += 1
            If _hubNames(panel) = SettingKeys.bem("") Then
                ' The width limit that picks 4096 or 8192 is 10 when the hub name matches the
                ' first string, and 8 otherwise; the same split is used again when e adds its
                ' offset.
                If _cellWidths2(panel) <= 10 Then cp = _currentMark * &H1000 Else cp = _currentMark * &H2000
            Else
                If _cellWidths2(panel) <= 8 Then cp = _currentMark * &H1000 Else cp = _currentMark * &H2000
            End If
            _currentMark -= 1

            ' With BackupCheck checked, the size value is multiplied by 11 before any halving or
            ' offset.
            If BackupCheck.Checked = True Then
                cp = cp * 11
            End If

            ' _useAlternateSource becomes True, and cp is halved, only when width is at most 16,
            ' height is at most 4, the card name is in the listed set and it is not the name
            ' tested at the inner If; every other case leaves it False.
            If _cellWidths2(panel) <= 16 Then

                If _cellHeights2(panel) <= 4 Then
                    If _cardNames(panel) = SettingKeys.bem("") Or _cardNames(panel) = SettingKeys.bem("lk") Or _cardNames(panel) = SettingKeys.bem("|l" + Chr(11)) Or _cardNames(panel) = SettingKeys.bem("sl" + Chr(11)) Or _cardNames(panel) = SettingKeys.bem("sl" + Chr(7)) Then

                        If _cardNames(panel) = SettingKeys.bem("wj}" + Chr(8) + Chr(10)) Then

                            _useAlternateSource = False

                        Else
                            _useAlternateSource = True

                            cp = cp \ 2
                        End If
                    End If
                Else
                    _useAlternateSource = False
                End If
            Else
                _useAlternateSource = False
            End If


            If _cellHeights2(panel) <= 4 Then
                If _cardNames(panel) = SettingKeys.bem("") Or _cardNames(panel) = SettingKeys.bem("lk") Or _cardNames(panel) = SettingKeys.bem("|l" + Chr(11)) Or _cardNames(panel) = SettingKeys.bem("sl" + Chr(11)) Or _cardNames(panel) = SettingKeys.bem("sl" + Chr(7)) Then

                End If
            End If

            ' When any frame had kind 2, a fixed 2703360 is added, or twice that for the wider
            ' case, using the same width threshold as the multiplier above.
            If e = True Then
                If _hubNames(panel) = SettingKeys.bem("") Then
                    If _cellWidths2(panel) <= 10 Then cp += 2703360 Else cp += 2703360 * 2
                Else
                    If _cellWidths2(panel) <= 8 Then cp += 2703360 Else cp += 2703360 * 2

                End If
            End If

            ' cp is scaled down by 2048 and split into three bytes written low first, plus a zero
            ' byte. For example, 32768 + 5406720 = 5439488 becomes 2656, written as 96, 10, 0, 0.
            cp = cp \ 2048
            cnn = CByte(cp \ 65536)
            cp = cp Mod 65536

            yrt = CByte(cp \ 256)
            ytrn = CByte(cp Mod 256)
            _outputStream.WriteByte(ytrn)
            _outputStream.WriteByte(yrt)
            _outputStream.WriteByte(cnn)
            _outputStream.WriteByte(0)

            ' ll starts at 0 and gets one bit per setting: bit 7 from _boolRowValuesB, bit 6 from
            ' _boolRowValuesC, and bit 5 set when BackupCheck is unchecked.
            If _boolRowValuesB(panel) = True Then
                ll = ll Or &H80
            Else
                ll = ll And &H7F
            End If

            If _boolRowValuesC(panel) = True Then
                ll = ll Or &H40
            Else
                ll = ll And &HBF
            End If

            If BackupCheck.Checked = True Then
                ll = ll And &HDF
            Else
                ll = ll Or &H20
            End If

            ' Bit 4 marks the wider layout; its width limit depends on the hub name: 10 for the
            ' first string, 5 for the second and 8 for any other.
            If _hubNames(panel) = SettingKeys.bem("") Then
                If _cellWidths2(panel) <= 10 Then
                    ll = ll And &HEF
                Else
                    ll = ll Or &H10
                End If
            ElseIf _hubNames(panel) = SettingKeys.bem("wj}" + Chr(8) + Chr(10)) Then
                If _cellWidths2(panel) <= 5 Then
                    ll = ll And &HEF
                Else
                    ll = ll Or &H10
                End If
            Else
                If _cellWidths2(panel) <= 8 Then
                    ll = ll And &HEF
                Else
                    ll = ll Or &H10
                End If
            End If
            ' The low nibble holds 15 minus _intervalLevel, so the level must be 0 to 15 to fit; a
            ' level of 1 (forced when _autoFill is on and e is True) stores 14 there.
            ll = ll And &HF0
            ll = ll Or (15 - _intervalLevel)
            _outputStream.WriteByte(ll)

            _intervalLevel = g

            ' twa bit 0 copies e, and bit 1 is set when the hub name matches the first string.
            If e = True Then
                twa = twa Or &H1
            Else
                twa = twa And &HFE
            End If
            If _hubNames(panel) = SettingKeys.bem("") Then
                twa = twa Or &H2
            Else
                twa = twa And (&HFF - &H2)
            End If

            enabledNow = EnableCheck.Checked
            ' Bit 2 is cleared only when e is True and EnableCheck is checked; in every other case
            ' it is set.
            If e = True Then
                If Not EnableCheck.Checked Then
                    twa = twa Or &H4
                Else
                    twa = twa And &HFB
                End If
            Else
                twa = twa Or &H4
            End If

            If useExt = True Then
                twa = twa Or &H20
            Else
                twa = twa And &HDF
            End If

            _outputStream.WriteByte(twa)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            ' Tile width times the panel's X scale, written as a 16-bit value low byte first; the
            ' product must stay below 65536.
            _outputStream.WriteByte(CByte((_tileWidths(_selectedSlot) * _scaleX(panel)) Mod 256))
            _outputStream.WriteByte(CByte((_tileWidths(_selectedSlot) * _scaleX(panel)) \ 256))
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            ' One enable byte for each of the three periods comes first; their times follow after
            ' the day mask.
            If (PeriodCheck1.Checked = True) Then
                _outputStream.WriteByte(1)
            Else
                _outputStream.WriteByte(0)
            End If
            If (PeriodCheck2.Checked = True) Then
                _outputStream.WriteByte(1)
            Else
                _outputStream.WriteByte(0)
            End If
            If (PeriodCheck3.Checked = True) Then
                _outputStream.WriteByte(1)
            Else
                _outputStream.WriteByte(0)
            End If
            ' The weekday mask uses bit 0 for DayCheck1 up to bit 6 for DayCheck7, so checking
            ' days 1, 3 and 5 gives 1 + 4 + 16 = 21.
            If (DayCheck1.Checked = True) Then yuio = yuio Or 1
            If (DayCheck2.Checked = True) Then yuio = yuio Or 2
            If (DayCheck3.Checked = True) Then yuio = yuio Or 4
            If (DayCheck4.Checked = True) Then yuio = yuio Or 8
            If (DayCheck5.Checked = True) Then yuio = yuio Or 16
            If (DayCheck6.Checked = True) Then yuio = yuio Or 32
            If (DayCheck7.Checked = True) Then yuio = yuio Or 64

            ' OptionRadio overrides the mask with &H81 whatever days are checked.
            If OptionRadio.Checked = True Then
                _outputStream.WriteByte(&H81)
            Else
                _outputStream.WriteByte(yuio)
            End If

            ' Each period takes four bytes (start hour, start minute, end hour, end minute); a
            ' disabled period writes four 255 bytes so the following fields keep their offsets.
            If PeriodCheck1.Checked = True Then

                _outputStream.WriteByte(CByte(PeriodStart1.Value.Hour))
                _outputStream.WriteByte(CByte(PeriodStart1.Value.Minute))

                _outputStream.WriteByte(CByte(PeriodEnd1.Value.Hour))
                _outputStream.WriteByte(CByte(PeriodEnd1.Value.Minute))

            Else
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
            End If


            If PeriodCheck2.Checked = True Then
                _outputStream.WriteByte(CByte(PeriodStart2.Value.Hour))
                _outputStream.WriteByte(CByte(PeriodStart2.Value.Minute))

                _outputStream.WriteByte(CByte(PeriodEnd2.Value.Hour))
                _outputStream.WriteByte(CByte(PeriodEnd2.Value.Minute))
            Else
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
            End If
            If PeriodCheck3.Checked = True Then
                _outputStream.WriteByte(CByte(PeriodStart3.Value.Hour))
                _outputStream.WriteByte(CByte(PeriodStart3.Value.Minute))


                _outputStream.WriteByte(CByte(PeriodEnd3.Value.Hour))
                _outputStream.WriteByte(CByte(PeriodEnd3.Value.Minute))
            Else
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
            End If
            ' Each schedule time takes two bytes (hour, minute), with 255, 255 when its check box
            ' is off.
            If ScheduleCheck1.Checked = True Then
                _outputStream.WriteByte(CByte(ScheduleTime1.Value.Hour))
                _outputStream.WriteByte(CByte(ScheduleTime1.Value.Minute))
            Else
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
            End If

            If ScheduleCheck2.Checked = True Then
                _outputStream.WriteByte(CByte(ScheduleTime2.Value.Hour))
                _outputStream.WriteByte(CByte(ScheduleTime2.Value.Minute))
            Else
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
            End If
            If ScheduleCheck3.Checked = True Then
                _outputStream.WriteByte(CByte(ScheduleTime3.Value.Hour))
                _outputStream.WriteByte(CByte(ScheduleTime3.Value.Minute))
            Else
                _outputStream.WriteByte(255)
                _outputStream.WriteByte(255)
            End If

            ' SpeedTrack.Value must be within 0 to 255 for CByte.
            _outputStream.WriteByte(CByte(SpeedTrack.Value))

            ' Three speeds are packed into two-bit fields at bits 0-1, 2-3 and 4-5, so each must
            ' be 0 to 3 to avoid spilling into its neighbour. Speeds 2, 1 and 3 give 2 Or 4 Or 48
            ' = 54.
            i = CByte(ScheduleSpeed1.Value)
            i = i Or CByte(ScheduleSpeed2.Value * &H4)
            i = i Or CByte(ScheduleSpeed3.Value * &H10)
            _outputStream.WriteByte(i)
            ' Only day and month are stored; the year of DatePicker is not written.
            _outputStream.WriteByte(CByte(DatePicker.Value.Day))
            _outputStream.WriteByte(CByte(DatePicker.Value.Month))

            ' The test here is strictly less than 8, unlike the less-or-equal tests used
            ' elsewhere, so width 8 writes 0.
            If _cellWidths2(panel) < 8 Then
                _outputStream.WriteByte(1)
            Else
                _outputStream.WriteByte(0)
            End If

            ' Uses the same width and height limits as the _useAlternateSource test, without the
            ' card-name check.
            If _cellWidths2(panel) <= 16 Then

                If _cellHeights2(panel) <= 4 Then


                    _outputStream.WriteByte(1)

                Else
                    _outputStream.WriteByte(0)
                End If
            Else
                _outputStream.WriteByte(0)
            End If

            ' The fields above fill exactly 64 bytes. From here, 159 zero bytes follow, then eight
            ' bytes whose seventh (file offset 229) is 1, for 231 bytes in total.
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)


            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)

            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(0)
            _outputStream.WriteByte(1)
            _outputStream.WriteByte(0)

            ' Two more zero bytes are written unless the hub name matches the first string and
            ' width is at most 10, so _inputBuffer starts at offset 231 or 233; the cp changes in
            ' this block are not written to the file.
            If _hubNames(panel) = SettingKeys.bem("") Then
                If _cellWidths2(panel) <= 10 Then
                    If e = True Then
                        cp += 2703360
                    End If
                Else
                    If e = True Then
                        cp += 2703360 * 2

                    End If
                    _outputStream.WriteByte(0)
                    _outputStream.WriteByte(0)
                End If
            Else
                _outputStream.WriteByte(0)
                _outputStream.WriteByte(0)
                If _boolRowValuesC(panel) = True Then
                End If

            End If

            ' Copies _inputBuffer(0) through _inputBuffer(806), 807 bytes, so the buffer needs at
            ' least that many elements.
            n = 0
            Do
                _outputStream.WriteByte(_inputBuffer(n))
                n += 1
            Loop While n <= 806
            _outputStream.WriteByte(&H37)
            ' From here the form stays disabled and the rest of the work is left to the timer
            ' started below; _panelIndex keeps the panel that was saved.
            _writeOffset = 0
            Me.Enabled = False
            _panelIndex = panel

            ' With e True, the progress bar is shown only when _currentMark exceeds 1, starting at
            ' 10 when it exceeds 10 (Maximum is then at least 11) and at 0 otherwise.
            If e = True Then

                _tickCounter = 0
                If _currentMark > 1 Then
                    LoadProgress.Maximum = CInt(_currentMark)
                    LoadProgress.Visible = True
                    If _currentMark > 10 Then
                        LoadProgress.Value = 10
                    Else
                        LoadProgress.Value = 0
                    End If
                End If
                EffectTimer1.Enabled = True

            Else
                WaitTimer.Enabled = True
            End If
            ' The footer and top menu stay disabled until whatever the started timer runs turns
            ' them back on.
            FooterPanel.Enabled = False
            TopMenuStrip.Enabled = False
        Else
            ' The cancel path leaves _outputStream and the file untouched and re-enables the whole
            ' form.
            ShowVisiblePieces()
            FooterPanel.Enabled = True
            MainToolStrip.Enabled = True
            WaitTimer.Enabled = False
            TopMenuStrip.Enabled = True
            _currentStep = 1
            LoadProgress.Visible = False
            Me.Enabled = True
        End If
    End Sub

    Private Sub LoadSettingsFromFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileMenuItem.Click, OpenToolButton.Click

        Try
            ImportDialog.Filter = SettingKeys.bem("wjsm{ahu\smh\s{j\ssbjohq`ld2ms< a]@zXmyBahu\smh\s{j\ssbjohq`ld2ms< xw\@zXmysbhud2ms<ssfbfR@ceaysbhud2ms<c@vBahu@ldx@vBElang`oe@@@@@@@@@@more@@@@@@@@@@@@@@@@@@@@@@kf`@@@@@@@1at`sexzzsr")
        Catch ex As ArgumentException
            ' The hidden filter is no filter string here: the dialog then lists every file.
        End Try
        ' Nothing is reset when the dialog is cancelled.
        If ImportDialog.ShowDialog() = DialogResult.OK Then
            Dim folder As String
            Dim projectName As String
            Dim baseName As String
            Dim path As String
            path = ImportDialog.FileName
            ' Scans back from the last character until it finds the character returned by
            ' SettingKeys.bem("c") or reaches index 1; if that character never appears,
            ' separatorIndex stops at 1. A path longer than 32767 characters would overflow
            ' CShort.
            Dim separatorIndex As Short = CShort(path.Length - 1)
            If separatorIndex > 0 Then
                Do While separatorIndex > 1 And path(separatorIndex) <> SettingKeys.bem("c")
                    separatorIndex -= 1
                Loop
                ' ReadProjectFile runs before the path is split and before the arrays below are
                ' cleared, so the clearing and InitializeDefaults come after whatever it loads.
                ReadProjectFile()
                _frameIndex = 0
                ' folder takes characters 0 through separatorIndex, keeping the separator.
                ' projectName takes the rest to the end, and baseName takes the same start but
                ' drops the last five characters. For a 20-character path with the separator at 9,
                ' these are characters 0-9, 10-19 and 10-14. A part whose loop never runs stays
                ' Nothing.
                Dim folderEnd As Single = separatorIndex
                Do While _frameIndex <= folderEnd
                    folder &= path(CInt(_frameIndex))
                    _frameIndex += 1
                Loop
                _frameIndex = separatorIndex + 1
                Dim i As Single = path.Length - 1
                Do While _frameIndex <= i
                    projectName &= path(CInt(_frameIndex))
                    _frameIndex += 1
                Loop
                _frameIndex = separatorIndex + 1
                Dim y As Single = path.Length - 6
                Do While _frameIndex <= y
                    baseName &= path(CInt(_frameIndex))
                    _frameIndex += 1
                Loop
                ' The three parts are saved to application settings, so they persist beyond this
                ' session.
                WindowsApplication1.Settings1.Default.WorkFolder = folder
                Me.work = folder
                WindowsApplication1.Settings1.Default.nameled = projectName
                WindowsApplication1.Settings1.Default.namfold = baseName
                WindowsApplication1.Settings1.Default.Save()
                MainPreview.Visible = False
                PreviewLarge.Visible = False
                ThumbnailThree.Visible = False
                ThumbnailTwo.Visible = False
                ThumbnailOne.Visible = False
                ThumbnailEight.Visible = False
                ThumbnailSeven.Visible = False
                ThumbnailSix.Visible = False
                ThumbnailFive.Visible = False
                ThumbnailFour.Visible = False
                ' Removes the first node until RemoveAt throws on the empty collection; the
                ' exception is caught and ignored, and that ends the loop.
                Try
                    Do
                        ContentTree.Nodes.RemoveAt(0)
                    Loop While True
                Catch r As Exception

                End Try
                ' Only indexes 1 to 50 are reset; index 0 keeps its value, and panel is left at 51
                ' when these loops finish.
                panel = 1
                Do
                    _boolRowFlags(panel) = False
                    panel += 1
                Loop While panel <= 50

                ' Clears _cellUsed for every panel and page pair from 1 to 50.
                panel = 1
                Do
                    _currentPage2 = 1
                    Do
                        _cellUsed(panel, _currentPage2) = False
                        _currentPage2 += 1
                    Loop While _currentPage2 <= 50
                    panel += 1
                Loop While panel <= 50

                ' Resets kind and lock for frames 1 to 10 of every page and panel, which clears
                ' the kind-2 frames that SaveFile's scan looks for.
                panel = 1
                Do

                    Dim zvuk As Integer = 1

                    Do
                        _frameIndex = 1
                        Do
                            _cellKinds(panel, zvuk, _frameIndex) = 0
                            _lockedFlags(panel, zvuk, _frameIndex) = False
                            _frameIndex += 1
                        Loop While _frameIndex <= 10
                        zvuk += 1
                    Loop While zvuk <= 50
                    panel += 1
                Loop While panel <= 50

                ' Defaults are applied only after all arrays are cleared, and StatusTimer starts
                ' last.
                InitializeDefaults()
                StatusTimer.Enabled = True
            Else

            End If
        End If
    End Sub

End Class
