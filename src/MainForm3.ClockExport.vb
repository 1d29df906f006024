' Exports a fixed sequence of clock images to an output stream, one group per tick of
' EffectTimer1, and mirrors two checkboxes into per-slot flag grids. The tick handler runs the
' stage whose number matches _tickCounter and then adds one to the counter, so twelve ticks (0 to
' 11) carry the whole export. Each stage renders a range of values and calls DispatchPanelAction
' after every render. Stage 0 saves and clears BackupCheck. Stage 11 writes trailing zero bytes,
' restores BackupCheck, stops EffectTimer1 and starts WaitTimer. The checkbox handlers index their
' grids by panel, _currentPage2 and _selectedSlot, so those must point at the slot being edited.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits Form

#Region "fields"
    ''' <summary>
    ''' Holds BackupCheck's state from stage 0 so stage 11 can put it back; if the export stops
    ''' before stage 11, the checkbox stays cleared.
    ''' </summary>
    Private _savedBackupCheck As Boolean
#End Region


    ''' <summary>
    ''' Runs one export stage per timer tick, chosen by _tickCounter. The sequence starts from the
    ''' beginning only if _tickCounter is 0 when EffectTimer1 is enabled. _frameIndex is a shared
    ''' field used as the loop variable, so after a tick it holds whatever value the last loop left
    ''' in it.
    ''' </summary>
    Private Sub WriteClockFrames(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EffectTimer1.Tick
        Dim drawDigits As Boolean
        Dim drawSuffix As Boolean
        Dim drawFiveMinute As Boolean
        Dim drawDayOn As Boolean
        Dim drawDayOff As Boolean
        Dim drawMonthOn As Boolean
        Dim drawMonthOff As Boolean
        Dim drawYearShort As Boolean
        Dim drawYearLong As Boolean
        Dim drawTemperature As Boolean

        ' Stage 0 saves BackupCheck's value first and then clears the checkbox, which stays
        ' cleared for the length of the export.
        If _tickCounter = 0 Then
            _savedBackupCheck = BackupCheck.Checked
            BackupCheck.Checked = False
            For _frameIndex = 1 To 10
                If _boolGrid07(panel, _currentPage2, _frameIndex) Or _boolGrid02(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawDigits = True
            If drawDigits Then
                ' Renders values 0 to 59, which is 60 renders, each paired with one
                ' DispatchPanelAction call.
                For _frameIndex = 0 To 59
                    RenderDigitsPlain(_frameIndex)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 245760
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 491520
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        ' Stage 1 repeats the same 0 to 59 range through RenderDigitsWithSuffix, again with one
        ' dispatch per render.
        If _tickCounter = 1 Then
            For _frameIndex = 1 To 10
                If _boolGrid07(panel, _currentPage2, _frameIndex) Or _boolGrid02(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawSuffix = True
            If drawSuffix Then
                For _frameIndex = 0 To 59
                    RenderDigitsWithSuffix(_frameIndex)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 245760
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 491520
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        If _tickCounter = 2 Then
            For _frameIndex = 1 To 10
                If _boolGrid07(panel, _currentPage2, _frameIndex) Or _boolGrid02(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawFiveMinute = True
            If drawFiveMinute Then
                ' Stage 2 covers twice the range, 0 to 119, so it issues 120 render and dispatch
                ' pairs.
                For _frameIndex = 0 To 119
                    RenderFiveMinuteClock(_frameIndex)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 491520
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 983040
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        If _tickCounter = 3 Then
            For _frameIndex = 1 To 10
                If _boolGrid09(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawDayOn = True
            If drawDayOn Then
                ' Stages 3 and 4 render days 1 to 31, with the second argument True here and False
                ' in stage 4. Months in stages 5 and 6 and years in stages 7 and 8 use the same
                ' True then False split.
                For dayIndex As Integer = 1 To 31
                    RenderTextClock(dayIndex, True)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 126976
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 253952
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        If _tickCounter = 4 Then
            For _frameIndex = 1 To 10
                If _boolGrid09(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawDayOff = True
            If drawDayOff Then
                For dayIndex2 As Integer = 1 To 31
                    RenderTextClock(dayIndex2, False)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 126976
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 253952
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        If _tickCounter = 5 Then
            For _frameIndex = 1 To 10
                If _boolGrid09(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawMonthOn = True
            If drawMonthOn Then
                ' Months 1 to 12 give 12 renders per stage, so stages 5 and 6 together issue 24
                ' render and dispatch pairs.
                For monthIndex As Integer = 1 To 12
                    RenderTwoDigitBitmap(monthIndex, True)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 49152
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 98304
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        If _tickCounter = 6 Then
            For _frameIndex = 1 To 10
                If _boolGrid09(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawMonthOff = True
            If drawMonthOff Then
                For monthIndex2 As Integer = 1 To 12
                    RenderTwoDigitBitmap(monthIndex2, False)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 49152
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 98304
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        If _tickCounter = 7 Then
            For _frameIndex = 1 To 10
                If _boolGrid09(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawYearShort = True
            If drawYearShort Then
                ' Passes values 0 to 99 with True, which is 100 renders.
                For yearIndex As Integer = 0 To 99
                    RenderYearBitmap(yearIndex, True)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 409600
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 819200
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        If _tickCounter = 8 Then
            For _frameIndex = 1 To 10
                If _boolGrid09(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawYearLong = True
            If drawYearLong Then
                ' Passes 1378 to 1477 with False, the same count as stage 7: 1477 - 1378 + 1 = 100
                ' renders.
                For yearIndex2 As Integer = 1378 To 1477
                    RenderYearBitmap(yearIndex2, False)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 49152
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 98304
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        If _tickCounter = 9 Then
            ' Stage 9 renders 1 to 6 first and 0 last, giving seven renders in the order 1, 2, 3,
            ' 4, 5, 6, 0.
            For weekdayIndex As Integer = 1 To 6
                RenderWeekdayBitmap(weekdayIndex)
                DispatchPanelAction()
            Next
            RenderWeekdayBitmap(0)
            DispatchPanelAction()
        End If

        If _tickCounter = 10 Then
            For _frameIndex = 1 To 10
                If _boolGrid10(panel, _currentPage2, _frameIndex) Then
                End If
            Next
            drawTemperature = True
            If drawTemperature Then
                ' The loop index is shifted down by 10, so RenderSignedBitmap receives -10 through
                ' 89. For example, index 0 gives -10 and index 99 gives 89.
                For temperatureIndex As Integer = 0 To 99
                    RenderSignedBitmap(temperatureIndex - 10)
                    DispatchPanelAction()
                Next
            Else
                If _cellWidths2(panel) <= 0 Then
                    For _frameIndex = 1 To 409600
                        _outputStream.WriteByte(0)
                    Next
                Else
                    For _frameIndex = 1 To 819200
                        _outputStream.WriteByte(0)
                    Next
                End If
            End If
        End If

        If _tickCounter = 11 Then
            ' Stage 11 pads the stream with zero bytes written one at a time. It writes 110592
            ' bytes when the panel's width entry is 8 or less, and twice that, 221184, otherwise.
            If _cellWidths2(panel) <= 8 Then
                For _frameIndex = 1 To 110592
                    _outputStream.WriteByte(0)
                Next
            Else
                For _frameIndex = 1 To 221184
                    _outputStream.WriteByte(0)
                Next
            End If
            ' BackupCheck is restored before EffectTimer1 is stopped, so the checkbox already
            ' holds its saved value when WaitTimer takes over.
            BackupCheck.Checked = _savedBackupCheck
            EffectTimer1.Enabled = False
            WaitTimer.Enabled = True
        End If

        ' The counter goes up on every tick, including the last. After stage 11 it reaches 12, so
        ' a restart without resetting it matches no stage.
        _tickCounter = _tickCounter + 1
    End Sub

    ''' <summary>
    ''' Stores the invert state for the selected slot of the current page and panel.
    ''' </summary>
    Private Sub OnInvertCheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InvertCheckBox.CheckedChanged
        _boolGrid11(panel, _currentPage2, _selectedSlot) = InvertCheckBox.Checked
        ' RefreshTimer2 follows the form's Enabled state: it is started when the form is enabled
        ' and stopped when it is not.
        RefreshTimer2.Enabled = Me.Enabled
    End Sub

    Private Sub ShowAboutWindow(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutMenuItem.Click
        DialogHost.occ.refr.Show()
    End Sub

    ''' <summary>
    ''' Copies the loop checkbox into _activeFlags for the selected slot. The two branches together
    ''' amount to assigning Checked directly.
    ''' </summary>
    Private Sub OnLoopCheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoopCheckBox.CheckedChanged
        If LoopCheckBox.Checked Then
            _activeFlags(panel, _currentPage2, _selectedSlot) = True
        Else
            _activeFlags(panel, _currentPage2, _selectedSlot) = False
        End If
    End Sub

End Class
