' Builds clock frames for the current panel and page. Each function walks slots 1 to 10 and, for
' every slot whose kind is 2, renders a clock face and two-digit text from the beat into
' intermediate bitmaps that are passed to LoadPixelsFromBitmap. Each call first replaces
' _sourceBitmap with a 24-bit canvas sized from the panel's cell dimensions and scale, then clears
' _primaryData. Geometry, colours, captions and flags come from arrays indexed by panel,
' _currentPage2 and slot. _selectedSlot holds the slot being drawn and is set back to 1 after the
' loop.
Imports System.Drawing.Imaging

Partial Public NotInheritable Class MainForm3
    Inherits Form

#Region "Analog Clock with beats - original version"
    ''' <summary>
    ''' Draws an hour-hand face only when the slot's _captionC is empty, and the beat as two digits
    ''' only when _captionB is empty; beat is passed ByRef but never assigned here.
    ''' </summary>
    Function RenderDigitsPlain(ByRef beat As Byte) As Bitmap
        ' The canvas is cell size times panel scale, so a cell width of 32 with scale 4 gives a
        ' 128-pixel-wide bitmap.
        _sourceBitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), PixelFormat.Format24bppRgb)
        Dim index As Integer
        Dim slot As Byte, tens As Byte, ones As Byte
        Dim faceImage As Bitmap
        Dim faceHeight As Short, faceWidth As Short
        Dim textImage As Bitmap
        Dim textHeight As Short, textWidth As Short

        ' Zeroing the whole buffer means nothing from an earlier call remains in _primaryData
        ' before this call's slots are processed.
        For index = 0 To _primaryData.Length - 1
            _primaryData(index) = 0
        Next
        ' The Byte counter covers slots 1 to 10; slots of any other kind are skipped entirely,
        ' with no face or text.
        For slot = 1 To 10
            If _cellKinds(panel, _currentPage2, slot) = 2 Then
                ' The shared slot index points at the slot being drawn while its render and load
                ' calls run.
                _selectedSlot = slot
                If _boolGrid02(panel, _currentPage2, slot) Then
                    ' Face size is taken from the slot's edge arrays in unscaled units: right
                    ' minus left, and bottom minus _originY.
                    faceWidth = _rightEdge(panel, _currentPage2, slot) - _leftEdge(panel, _currentPage2, slot)
                    faceHeight = _bottomEdge(panel, _currentPage2, slot) - _originY(panel, _currentPage2, slot)

                    'create image
                    faceImage = New Bitmap(faceWidth, faceHeight, PixelFormat.Format24bppRgb)
                    If _captionC(panel, _currentPage2, slot) = "" Then
                        ' With a whole-number scale, the size argument reduces to the slot span
                        ' minus one; for example, right 50, left 10 and scale 2 give (100 - 20) \
                        ' 2 - 1 = 39.
                        faceImage = DrawHourHand((_rightEdge(panel, _currentPage2, slot) * _scaleX2 - _leftEdge(panel, _currentPage2, slot) * _scaleX2) \ _scaleX2 - 1, (_bottomEdge(panel, _currentPage2, slot) * _scaleY2 - _originY(panel, _currentPage2, slot) * _scaleY2) \ _scaleY2 - 1, 0, 0, 0, _fillColors(panel, _currentPage2, slot), beat)
                        LoadPixelsFromBitmap(faceImage)
                    End If
                End If
                ' Splitting the beat this way zero-pads single digits: beat 7 gives tens 0 and
                ' ones 7, so the text is "07". Beat 123 gives tens 12, so the text becomes "123".
                ones = beat Mod 10
                tens = beat \ 10

                If _boolGrid07(panel, _currentPage2, slot) Then
                    textWidth = _rightEdge(panel, _currentPage2, slot) - _leftEdge(panel, _currentPage2, slot)
                    textHeight = _bottomEdge(panel, _currentPage2, slot) - _originY(panel, _currentPage2, slot)

                    'create image
                    textImage = New Bitmap(textWidth, textHeight, PixelFormat.Format24bppRgb)
                    If _captionB(panel, _currentPage2, slot) = "" Then
                        ' The first argument adds twice _advanceX to _altBaseY, and _handLength is
                        ' passed for both of the next two arguments.
                        textImage = RenderTextBitmapBySlot(_altBaseY(_currentPage2, slot) + _advanceX(panel, _currentPage2, slot) * 2 + _labelShift(panel, _currentPage2, slot), _anchorX2(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones), _outlineColors(panel, _currentPage2, slot), _boolGrid03(panel, _currentPage2, slot))
                        LoadPixelsFromBitmap(textImage)
                    End If
                End If
            End If
        Next

        ' Resetting here leaves the shared slot index at 1 however many slots were drawn.
        _selectedSlot = 1
    End Function

#End Region

#Region "Analog Clock with Beats and text"
    'analog clock with text and beat
    Function RenderDigitsWithSuffix(ByRef beat As Byte) As Bitmap
        ' Same canvas sizing as the other renderers: cell size multiplied by the panel's scale on
        ' each axis.
        _sourceBitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), PixelFormat.Format24bppRgb)
        Dim index As Integer
        Dim slot As Byte, tens As Byte, ones As Byte
        Dim faceImage As Bitmap
        Dim faceHeight As Short, faceWidth As Short
        Dim textImage As Bitmap
        Dim textHeight As Short, textWidth As Short

        For index = 0 To _primaryData.Length - 1
            _primaryData(index) = 0
        Next
        For slot = 1 To 10
            If _cellKinds(panel, _currentPage2, slot) = 2 Then
                _selectedSlot = slot
                If _boolGrid02(panel, _currentPage2, slot) Then
                    faceWidth = _rightEdge(panel, _currentPage2, slot) - _leftEdge(panel, _currentPage2, slot)
                    faceHeight = _bottomEdge(panel, _currentPage2, slot) - _originY(panel, _currentPage2, slot)

                    'create image
                    faceImage = New Bitmap(faceWidth, faceHeight, PixelFormat.Format24bppRgb)
                    ' Unlike RenderDigitsPlain, the minute-hand face is drawn whenever _boolGrid02
                    ' is set, regardless of any caption.
                    faceImage = DrawMinuteHand((_rightEdge(panel, _currentPage2, slot) * _scaleX2 - _leftEdge(panel, _currentPage2, slot) * _scaleX2) \ _scaleX2 - 1, (_bottomEdge(panel, _currentPage2, slot) * _scaleY2 - _originY(panel, _currentPage2, slot) * _scaleY2) \ _scaleY2 - 1, 0, 0, 0, _fillColors(panel, _currentPage2, slot), beat)
                    LoadPixelsFromBitmap(faceImage)
                    ' The tick ring and dot ring are loaded after the hand. They receive the full
                    ' slot span without the minus one that the hand gets, e.g. 40 instead of 39
                    ' for edges 10 and 50.
                    If _boolGrid19(panel, _currentPage2, slot) Then
                        faceImage = DrawTickRing((_rightEdge(panel, _currentPage2, slot) * _scaleX2 - _leftEdge(panel, _currentPage2, slot) * _scaleX2) \ _scaleX2, (_bottomEdge(panel, _currentPage2, slot) * _scaleY2 - _originY(panel, _currentPage2, slot) * _scaleY2) \ _scaleY2, _glyphWidth(panel, _currentPage2, slot), _glyphHeight(panel, _currentPage2, slot), _accentColors(panel, _currentPage2, slot))
                        LoadPixelsFromBitmap(faceImage)
                        ' The dot ring takes its sizing from _anchorY2 and _advanceY and its
                        ' colour from _colorGrid09, separate from the tick ring's glyph sizes and
                        ' accent colour.
                        faceImage = DrawDotRing((_rightEdge(panel, _currentPage2, slot) * _scaleX2 - _leftEdge(panel, _currentPage2, slot) * _scaleX2) \ _scaleX2, (_bottomEdge(panel, _currentPage2, slot) * _scaleY2 - _originY(panel, _currentPage2, slot) * _scaleY2) \ _scaleY2, _anchorY2(panel, _currentPage2, slot), _advanceY(panel, _currentPage2, slot), _colorGrid09(panel, _currentPage2, slot))
                        LoadPixelsFromBitmap(faceImage)
                    End If
                End If
                ones = beat Mod 10
                tens = beat \ 10

                If _boolGrid07(panel, _currentPage2, slot) Then
                    textWidth = _rightEdge(panel, _currentPage2, slot) - _leftEdge(panel, _currentPage2, slot)
                    textHeight = _bottomEdge(panel, _currentPage2, slot) - _originY(panel, _currentPage2, slot)

                    'create image
                    textImage = New Bitmap(textWidth, textHeight, PixelFormat.Format24bppRgb)
                    ' The suffix from SettingKeys.bem is appended only when _captionB is empty.
                    ' Otherwise plain digits are rendered, and either result is loaded below.
                    If _captionB(panel, _currentPage2, slot) = "" Then
                        ' This renderer positions text from _altBaseX plus a single _advanceX,
                        ' where RenderDigitsPlain uses _altBaseY plus twice _advanceX.
                        textImage = RenderTextBitmapBySlot(_altBaseX(_currentPage2, slot) + _advanceX(panel, _currentPage2, slot) + _labelShift(panel, _currentPage2, slot), _anchorX2(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones) & SettingKeys.bem(ChrW(5)), _outlineColors(panel, _currentPage2, slot), _boolGrid03(panel, _currentPage2, slot))
                    Else
                        textImage = RenderTextBitmapBySlot(_altBaseX(_currentPage2, slot) + _advanceX(panel, _currentPage2, slot) + _labelShift(panel, _currentPage2, slot), _anchorX2(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones), _outlineColors(panel, _currentPage2, slot), _boolGrid03(panel, _currentPage2, slot))
                    End If
                    LoadPixelsFromBitmap(textImage)
                End If
            End If
        Next

        _selectedSlot = 1
    End Function

#End Region

#Region "Analog Clock with Words"
    ''' <summary>
    ''' Draws a second-hand face and, as text, the beat counted in steps of five, followed by the
    ''' suffix from SettingKeys.bem.
    ''' </summary>
    Function RenderFiveMinuteClock(ByRef beat As Byte) As Bitmap
        _sourceBitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), PixelFormat.Format24bppRgb)
        Dim index As Integer
        Dim slot As Byte, tens As Byte, hourValue As Byte, ones As Byte
        Dim faceImage As Bitmap
        Dim faceHeight As Short, faceWidth As Short
        Dim textImage As Bitmap
        Dim textHeight As Short, textWidth As Short

        For index = 0 To _primaryData.Length - 1
            _primaryData(index) = 0
        Next
        For slot = 1 To 10
            If _cellKinds(panel, _currentPage2, slot) = 2 Then
                _selectedSlot = slot
                If _boolGrid02(panel, _currentPage2, slot) Then
                    faceWidth = _rightEdge(panel, _currentPage2, slot) - _leftEdge(panel, _currentPage2, slot)
                    faceHeight = _bottomEdge(panel, _currentPage2, slot) - _originY(panel, _currentPage2, slot)

                    'create image
                    faceImage = New Bitmap(faceWidth, faceHeight, PixelFormat.Format24bppRgb)
                    faceImage = DrawSecondHand((_rightEdge(panel, _currentPage2, slot) * _scaleX2 - _leftEdge(panel, _currentPage2, slot) * _scaleX2) \ _scaleX2 - 1, (_bottomEdge(panel, _currentPage2, slot) * _scaleY2 - _originY(panel, _currentPage2, slot) * _scaleY2) \ _scaleY2 - 1, 0, 0, 0, _fillColors(panel, _currentPage2, slot), beat)
                    LoadPixelsFromBitmap(faceImage)
                End If
                ' With _boolGrid11 set, beat 3 gives 0 and renders "00". Without it, values above
                ' 60 are first reduced by 60, and a result of 0 becomes 12: beat 62 gives 12, beat
                ' 37 gives 7 ("07"), and beat 60 takes the else branch and gives 12.
                If _boolGrid11(panel, _currentPage2, slot) Then
                    hourValue = beat \ 5
                ElseIf (beat > 60) Then
                    hourValue = beat - 60
                    hourValue = hourValue \ 5
                    If hourValue = 0 Then hourValue = 12
                Else
                    hourValue = beat \ 5
                    If hourValue = 0 Then hourValue = 12
                End If
                ones = hourValue Mod 10
                tens = hourValue \ 10

                If _boolGrid07(panel, _currentPage2, slot) Then
                    textWidth = _rightEdge(panel, _currentPage2, slot) - _leftEdge(panel, _currentPage2, slot)
                    textHeight = _bottomEdge(panel, _currentPage2, slot) - _originY(panel, _currentPage2, slot)

                    'create image
                    textImage = New Bitmap(textWidth, textHeight, PixelFormat.Format24bppRgb)
                    ' Text here is placed from _baseX plus _labelShift and always carries the
                    ' suffix; no caption is checked.
                    textImage = RenderTextBitmapBySlot(_baseX(_currentPage2, slot) + _labelShift(panel, _currentPage2, slot), _anchorX2(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones) & SettingKeys.bem(ChrW(5)), _outlineColors(panel, _currentPage2, slot), _boolGrid03(panel, _currentPage2, slot))
                    LoadPixelsFromBitmap(textImage)
                End If
            End If
        Next

        _selectedSlot = 1
    End Function

    ''' <summary>
    ''' Renders text only, with no face. The reverse flag chooses which text placements are drawn
    ''' and in what order; like beat, it is passed ByRef and not assigned.
    ''' </summary>
    Function RenderTextClock(ByRef beat As Byte, ByRef reverse As Boolean) As Bitmap
        _sourceBitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), PixelFormat.Format24bppRgb)
        Dim index As Integer
        Dim slot As Byte
        Dim textImage As Bitmap
        Dim tens As Byte
        Dim suffix As String
        Dim textHeight As Short, textWidth As Short
        Dim ones As Byte

        For index = 0 To _primaryData.Length - 1
            _primaryData(index) = 0
        Next
        For slot = 1 To 10
            If _cellKinds(panel, _currentPage2, slot) = 2 Then
                _selectedSlot = slot
                If _boolGrid09(panel, _currentPage2, slot) Then
                    textWidth = _rightEdge(panel, _currentPage2, slot) - _leftEdge(panel, _currentPage2, slot)
                    textHeight = _bottomEdge(panel, _currentPage2, slot) - _originY(panel, _currentPage2, slot)
                    ' _boolGrid13 chooses between two suffix strings from SettingKeys.bem; the
                    ' suffix is only appended to text placed from _baseX.
                    If _boolGrid13(panel, _currentPage2, slot) Then suffix = SettingKeys.bem(ChrW(16)) Else suffix = SettingKeys.bem(ChrW(18))
                    ones = beat Mod 10
                    tens = beat \ 10

                    'create image
                    textImage = New Bitmap(textWidth, textHeight, PixelFormat.Format24bppRgb)
                    ' The forward order is suffixed text at the _baseX position twice, then plain
                    ' digits at two _baseY positions.
                    If Not reverse Then
                        If _captionA(panel, _currentPage2, slot) = "" Then
                            textImage = RenderTextBitmapBySlot(_baseX(_currentPage2, slot) + _handWidth(panel, _currentPage2, slot), _handOffset(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones) & suffix, _colorGrid01(panel, _currentPage2, slot), _boolGrid05(panel, _currentPage2, slot))
                            LoadPixelsFromBitmap(textImage)
                        End If
                        If _captionA(panel, _currentPage2, slot) = "" Then
                            ' This call repeats the previous render with identical arguments and
                            ' loads it a second time.
                            textImage = RenderTextBitmapBySlot(_baseX(_currentPage2, slot) + _handWidth(panel, _currentPage2, slot), _handOffset(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones) & suffix, _colorGrid01(panel, _currentPage2, slot), _boolGrid05(panel, _currentPage2, slot))
                            LoadPixelsFromBitmap(textImage)
                        End If
                        If _captionA(panel, _currentPage2, slot) = "" Then
                            ' The first argument adds twice _handTilt plus _handWidth to _baseY.
                            textImage = RenderTextBitmapBySlot(_baseY(_currentPage2, slot) + _handTilt(panel, _currentPage2, slot) * 2 + _handWidth(panel, _currentPage2, slot), _handOffset(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones), _colorGrid01(panel, _currentPage2, slot), _boolGrid05(panel, _currentPage2, slot))
                            LoadPixelsFromBitmap(textImage)
                        End If
                        If _captionA(panel, _currentPage2, slot) = "" Then
                            ' This placement is shifted from the previous one by _handLength plus
                            ' 10 in the first argument. It is not loaded here; the load after both
                            ' branches picks it up.
                            textImage = RenderTextBitmapBySlot(_baseY(_currentPage2, slot) + _handLength(panel, _currentPage2, slot) + 10 + _handTilt(panel, _currentPage2, slot) * 2 + _handWidth(panel, _currentPage2, slot), _handOffset(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones), _colorGrid01(panel, _currentPage2, slot), _boolGrid05(panel, _currentPage2, slot))
                        End If
                    End If
                    ' Reverse mode draws the farther plain-digit placement first and loads it,
                    ' then renders the suffixed text, which the load below picks up.
                    If reverse Then
                        If _captionA(panel, _currentPage2, slot) = "" Then
                            textImage = RenderTextBitmapBySlot(_baseY(_currentPage2, slot) + _handLength(panel, _currentPage2, slot) + 10 + _handTilt(panel, _currentPage2, slot) * 2 + _handWidth(panel, _currentPage2, slot), _handOffset(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones), _colorGrid01(panel, _currentPage2, slot), _boolGrid05(panel, _currentPage2, slot))
                            LoadPixelsFromBitmap(textImage)
                        End If
                        If _captionA(panel, _currentPage2, slot) = "" Then
                            textImage = RenderTextBitmapBySlot(_baseX(_currentPage2, slot) + _handWidth(panel, _currentPage2, slot), _handOffset(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), CStr(tens) & CStr(ones) & suffix, _colorGrid01(panel, _currentPage2, slot), _boolGrid05(panel, _currentPage2, slot))
                        End If
                    End If
                    ' Whichever textImage was produced last in the chosen branch is loaded here,
                    ' so each branch's final render is loaded exactly once.
                    LoadPixelsFromBitmap(textImage)
                End If
            End If
        Next

        ' The slot index is reset to 1 only after all ten slots have been checked.
        _selectedSlot = 1
    End Function

#End Region
End Class
