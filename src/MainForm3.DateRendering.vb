' Draws date-style values as text into per-slot bitmaps and passes their pixels on: a two-digit
' number, a year, a signed number and a weekday name. Each Render method copies panel into
' _currentPanel, allocates _sourceBitmap at the panel's scaled cell size and zeroes _primaryData.
' It then walks slots 1 to 10 of _currentPage2. For each slot whose kind is 2 and whose
' method-specific flag is set, it builds a cell bitmap with RenderTextBitmapBySlot and hands it to
' LoadPixelsFromBitmap. _selectedSlot names the slot being drawn during the loop and is set back
' to 1 afterwards, and a separate timer tick calls RefreshPanel.
Partial Public NotInheritable Class MainForm3
    Inherits Form

    ''' <summary>
    ''' First index into every three-dimensional slot grid below; each Render method copies panel
    ''' into it on entry, so all lookups in one call use the same panel.
    ''' </summary>
    Private _currentPanel As Byte

    ''' <summary>
    ''' Splits Num into tens and units digits and draws them, followed by ")" or "-", into every
    ''' enabled kind-2 slot. Num and Box are ByRef but are only read here.
    ''' </summary>
    Public Function RenderTwoDigitBitmap(ByRef Num As Byte, ByRef Box As Boolean) As Bitmap
        _currentPanel = panel
        ' The canvas is the panel's cell width and height multiplied by its scale factors; CShort
        ' raises OverflowException if either product exceeds 32767.
        _sourceBitmap = New Bitmap(CShort(_cellWidths2(_currentPanel) * _scaleX(_currentPanel)), CShort(_cellHeights2(_currentPanel) * _scaleY(_currentPanel)), Imaging.PixelFormat.Format24bppRgb)

        ' Cleared before any slot is loaded so that pixels from an earlier call do not remain in
        ' the buffer.
        For A As Integer = 0 To _primaryData.Length - 1
            _primaryData(A) = 0
        Next
        ' H is a Byte counting 1 to 10, which matches the third index of the slot grids; slot 0 is
        ' never visited.
        Dim H As Byte = 1
        Do While H <= 10
            ' Only slots of kind 2 are drawn; other kinds are skipped without touching
            ' _selectedSlot.
            If _cellKinds(_currentPanel, _currentPage2, H) = 2 Then
                _selectedSlot = H
                ' _boolGrid09 is the per-slot switch for this value; slots with it off get no cell
                ' and no LoadPixelsFromBitmap call.
                If _boolGrid09(_currentPanel, _currentPage2, H) = True Then
                    Dim B, C As Short
                    ' Cell width is right minus left edge and height is bottom minus originY; the
                    ' Bitmap constructor below throws ArgumentException if either is zero or
                    ' negative.
                    B = CShort(_rightEdge(_currentPanel, _currentPage2, H) - _leftEdge(_currentPanel, _currentPage2, H))
                    C = CShort(_bottomEdge(_currentPanel, _currentPage2, H) - _originY(_currentPanel, _currentPage2, H))
                    Dim SymbolText As String
                    ' The suffix appended after the digits is chosen per slot by _boolGrid13.
                    If _boolGrid13(_currentPanel, _currentPage2, H) = True Then
                        SymbolText = ")"
                    Else
                        SymbolText = "-"
                    End If

                    ' Integer division keeps the leading zero: Num = 5 gives S1 = 0 and W1 = 5, so
                    ' the text is "05" plus the suffix, and Num = 47 gives "47". A Num of 100 or
                    ' more makes S1 two or three digits, e.g. 123 gives "123".
                    Dim W1 As Byte = CByte(Num Mod 10)
                    Dim S1 As Byte = CByte(Num \ 10)

                    ' If the caption test below fails, this blank B by C bitmap is what gets
                    ' loaded.
                    Dim Cell As New Bitmap(CInt(B), CInt(C), Imaging.PixelFormat.Format24bppRgb)

                    ' All calls in this branch test the same empty-caption condition, so either
                    ' all of them run or none do. Each one replaces Cell, so only the result of
                    ' the last call reaches LoadPixelsFromBitmap.
                    If Not Box Then
                        If _captionA(_currentPanel, _currentPage2, H) = "" Then
                            Cell = RenderTextBitmapBySlot(CShort(_rowStateB(_currentPage2, H) + _handTilt(_currentPanel, _currentPage2, H) + _handWidth(_currentPanel, _currentPage2, H)), CShort(_handOffset(_currentPanel, _currentPage2, H) + _frameOffsets(_currentPanel, _currentPage2, H)), _handLength(_currentPanel, _currentPage2, H), _handLength(_currentPanel, _currentPage2, H), S1 & W1 & SymbolText, _colorGrid01(_currentPanel, _currentPage2, H), _boolGrid05(_currentPanel, _currentPage2, H))
                        End If

                        If _captionA(_currentPanel, _currentPage2, H) = "" Then
                            Cell = RenderTextBitmapBySlot(CShort(_rowStateB(_currentPage2, H) + _handTilt(_currentPanel, _currentPage2, H) + _handWidth(_currentPanel, _currentPage2, H)), CShort(_handOffset(_currentPanel, _currentPage2, H) + _frameOffsets(_currentPanel, _currentPage2, H)), _handLength(_currentPanel, _currentPage2, H), _handLength(_currentPanel, _currentPage2, H), S1 & W1 & SymbolText, _colorGrid01(_currentPanel, _currentPage2, H), _boolGrid05(_currentPanel, _currentPage2, H))
                        End If

                        If _captionA(_currentPanel, _currentPage2, H) = "" Then
                            Cell = RenderTextBitmapBySlot(CShort(_rowStateB(_currentPage2, H) + _handTilt(_currentPanel, _currentPage2, H) + _handWidth(_currentPanel, _currentPage2, H)), CShort(_handOffset(_currentPanel, _currentPage2, H) + _frameOffsets(_currentPanel, _currentPage2, H)), _handLength(_currentPanel, _currentPage2, H), _handLength(_currentPanel, _currentPage2, H), S1 & W1 & SymbolText, _colorGrid01(_currentPanel, _currentPage2, H), _boolGrid05(_currentPanel, _currentPage2, H))
                        End If

                        If _captionA(_currentPanel, _currentPage2, H) = "" Then
                            ' Unlike the three calls above, the first argument here adds
                            ' _handLength + 12 to the same base sum; this is the last call in the
                            ' non-Box branch.
                            Cell = RenderTextBitmapBySlot(CShort(_rowStateB(_currentPage2, H) + _handLength(_currentPanel, _currentPage2, H) + 12 + _handTilt(_currentPanel, _currentPage2, H) + _handWidth(_currentPanel, _currentPage2, H)), CShort(_handOffset(_currentPanel, _currentPage2, H) + _frameOffsets(_currentPanel, _currentPage2, H)), _handLength(_currentPanel, _currentPage2, H), _handLength(_currentPanel, _currentPage2, H), S1 & W1 & SymbolText, _colorGrid01(_currentPanel, _currentPage2, H), _boolGrid05(_currentPanel, _currentPage2, H))
                        End If
                    End If

                    ' In the Box branch the shifted call comes first and the unshifted call
                    ' second, so Cell ends up holding the unshifted result.
                    If Box Then
                        If _captionA(_currentPanel, _currentPage2, H) = "" Then
                            Cell = RenderTextBitmapBySlot(CShort(_rowStateB(_currentPage2, H) + _handLength(_currentPanel, _currentPage2, H) + 12 + _handTilt(_currentPanel, _currentPage2, H) + _handWidth(_currentPanel, _currentPage2, H)), CShort(_handOffset(_currentPanel, _currentPage2, H) + _frameOffsets(_currentPanel, _currentPage2, H)), _handLength(_currentPanel, _currentPage2, H), _handLength(_currentPanel, _currentPage2, H), S1 & W1 & SymbolText, _colorGrid01(_currentPanel, _currentPage2, H), _boolGrid05(_currentPanel, _currentPage2, H))
                        End If
                        If _captionA(_currentPanel, _currentPage2, H) = "" Then
                            Cell = RenderTextBitmapBySlot(CShort(_rowStateB(_currentPage2, H) + _handTilt(_currentPanel, _currentPage2, H) + _handWidth(_currentPanel, _currentPage2, H)), CShort(_handOffset(_currentPanel, _currentPage2, H) + _frameOffsets(_currentPanel, _currentPage2, H)), _handLength(_currentPanel, _currentPage2, H), _handLength(_currentPanel, _currentPage2, H), S1 & W1 & SymbolText, _colorGrid01(_currentPanel, _currentPage2, H), _boolGrid05(_currentPanel, _currentPage2, H))
                        End If
                    End If
                    ' Runs once for each slot that passes the kind and flag checks, with whichever
                    ' Cell the branches above left behind.
                    LoadPixelsFromBitmap(Cell)
                End If
            End If
            H = CByte(H + 1)
        Loop
        ' Resetting here means that, after a normal return, other members see _selectedSlot as 1
        ' rather than the last slot drawn.
        _selectedSlot = 1
    End Function

    ''' <summary>
    ''' Draws a year value into each enabled kind-2 slot, using _boolGrid09 as the switch and
    ''' _boolGrid13 to choose the ")" or "-" suffix.
    ''' </summary>
    Public Function RenderYearBitmap(ByRef Num As Short, ByRef Box As Boolean) As Bitmap
        _currentPanel = panel
        _sourceBitmap = New Bitmap(CShort(_cellWidths2(_currentPanel) * _scaleX(_currentPanel)), CShort(_cellHeights2(_currentPanel) * _scaleY(_currentPanel)), Imaging.PixelFormat.Format24bppRgb)
        For A As Integer = 0 To _primaryData.Length - 1
            _primaryData(A) = 0
        Next
        Dim J As Byte = 1
        Do While J <= 10
            If _cellKinds(_currentPanel, _currentPage2, J) = 2 Then
                _selectedSlot = J
                If _boolGrid09(_currentPanel, _currentPage2, J) = True Then
                    Dim B, C As Short
                    B = CShort(_rightEdge(_currentPanel, _currentPage2, J) - _leftEdge(_currentPanel, _currentPage2, J))
                    C = CShort(_bottomEdge(_currentPanel, _currentPage2, J) - _originY(_currentPanel, _currentPage2, J))

                    Dim LayerText As String

                    If _boolGrid13(_currentPanel, _currentPage2, J) = True Then
                        LayerText = ")"
                    Else
                        LayerText = "-"
                    End If
                    Dim Cell As New Bitmap(CInt(B), CInt(C), Imaging.PixelFormat.Format24bppRgb)
                    Dim W2 As Short

                    If Not Box Then
                        If _captionA(_currentPanel, _currentPage2, J) = "" Then
                            ' W2 is Num minus 1300 when Num is below 1400, otherwise Num minus
                            ' 1400. For example, 1350 gives 50 and 1403 gives 3.
                            If Num < 1400 Then
                                W2 = CShort(Num - 1300)
                            Else
                                W2 = CShort(Num - 1400)
                            End If
                            Cell = RenderTextBitmapBySlot(CShort(_baseY(_currentPage2, J) + _handTilt(_currentPanel, _currentPage2, J) * 2 + _handWidth(_currentPanel, _currentPage2, J)), CShort(_handOffset(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), W2, _colorGrid01(_currentPanel, _currentPage2, J), _boolGrid05(_currentPanel, _currentPage2, J))
                        End If

                        If _captionA(_currentPanel, _currentPage2, J) = "" Then
                            ' This call passes Num unchanged and replaces the Cell produced from
                            ' W2 just above.
                            Cell = RenderTextBitmapBySlot(CShort(_baseY(_currentPage2, J) + _handTilt(_currentPanel, _currentPage2, J) * 2 + _handWidth(_currentPanel, _currentPage2, J)), CShort(_handOffset(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), Num, _colorGrid01(_currentPanel, _currentPage2, J), _boolGrid05(_currentPanel, _currentPage2, J))
                        End If

                        If _captionA(_currentPanel, _currentPage2, J) = "" Then
                            If Num < 1400 Then
                                W2 = CShort(Num - 1300)
                            Else
                                W2 = CShort(Num - 1400)
                            End If
                            ' Here the first argument is built from _baseX instead of _baseY plus
                            ' twice _handTilt, and the text is W2 followed by the suffix, e.g.
                            ' 1403 gives "3" plus the suffix.
                            Cell = RenderTextBitmapBySlot(CShort(_baseX(_currentPage2, J) + _handWidth(_currentPanel, _currentPage2, J)), CShort(_handOffset(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), W2 & LayerText, _colorGrid01(_currentPanel, _currentPage2, J), _boolGrid05(_currentPanel, _currentPage2, J))
                        End If

                        If _captionA(_currentPanel, _currentPage2, J) = "" Then
                            ' This is the last call of the non-Box branch, so Num followed by the
                            ' suffix, drawn from the _baseX position, is what gets loaded.
                            Cell = RenderTextBitmapBySlot(CShort(_baseX(_currentPage2, J) + _handWidth(_currentPanel, _currentPage2, J)), CShort(_handOffset(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), Num & LayerText, _colorGrid01(_currentPanel, _currentPage2, J), _boolGrid05(_currentPanel, _currentPage2, J))
                        End If
                    End If

                    ' The Box branch adds 2000 to Num, so Num = 24 produces "2024". The first call
                    ' appends the suffix and the second does not.
                    If Box Then
                        If _captionA(_currentPanel, _currentPage2, J) = "" Then
                            Cell = RenderTextBitmapBySlot(CShort(_baseX(_currentPage2, J) + _handWidth(_currentPanel, _currentPage2, J)), CShort(_handOffset(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), (2000 + Num) & LayerText, _colorGrid01(_currentPanel, _currentPage2, J), _boolGrid05(_currentPanel, _currentPage2, J))
                        End If

                        If _captionA(_currentPanel, _currentPage2, J) = "" Then
                            ' This call runs last when the caption is empty, so the loaded cell
                            ' shows 2000 + Num with no suffix, drawn from the _baseY position.
                            Cell = RenderTextBitmapBySlot(CShort(_baseY(_currentPage2, J) + _handTilt(_currentPanel, _currentPage2, J) * 2 + _handWidth(_currentPanel, _currentPage2, J)), CShort(_handOffset(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), CStr(2000 + Num), _colorGrid01(_currentPanel, _currentPage2, J), _boolGrid05(_currentPanel, _currentPage2, J))
                        End If
                    End If
                    LoadPixelsFromBitmap(Cell)
                End If
            End If
            J = CByte(J + 1)
        Loop
        _selectedSlot = 1
    End Function

    ''' <summary>
    ''' Draws Num with a "P:" prefix when it is zero or positive, or with a "-" prefix when
    ''' negative, into every kind-2 slot whose _boolGrid10 is set. _boolGrid15 picks the suffix, and
    ''' the colour and flag come from _colorGrid04 and _boolGrid06.
    ''' </summary>
    Public Function RenderSignedBitmap(ByVal Num As Short) As Bitmap
        _currentPanel = panel
        _sourceBitmap = New Bitmap(CShort(_cellWidths2(_currentPanel) * _scaleX(_currentPanel)), CShort(_cellHeights2(_currentPanel) * _scaleY(_currentPanel)), Imaging.PixelFormat.Format24bppRgb)
        For A As Integer = 0 To _primaryData.Length - 1
            _primaryData(A) = 0
        Next
        Dim J As Byte = 1
        Do While J <= 10
            If _cellKinds(_currentPanel, _currentPage2, J) = 2 Then
                _selectedSlot = J
                If _boolGrid10(_currentPanel, _currentPage2, J) = True Then
                    Dim LayerTextThree As String

                    If _boolGrid15(_currentPanel, _currentPage2, J) = True Then
                        LayerTextThree = "|"
                    Else
                        LayerTextThree = "y"
                    End If

                    Dim B, C As Short
                    Dim W1, S1 As Short
                    B = CShort(_rightEdge(_currentPanel, _currentPage2, J) - _leftEdge(_currentPanel, _currentPage2, J))
                    C = CShort(_bottomEdge(_currentPanel, _currentPage2, J) - _originY(_currentPanel, _currentPage2, J))
                    ' VB Mod keeps the sign of Num and \ truncates toward zero, so -37 gives W1 =
                    ' -7 and S1 = -3. Both digits share the sign of Num.
                    W1 = CShort(Num Mod 10)
                    S1 = CShort(Num \ 10)
                    Dim Cell As New Bitmap(CInt(B), CInt(C), Imaging.PixelFormat.Format24bppRgb)
                    Dim X As Short = CShort(_baseX(_currentPage2, J) + _fontSize(_currentPanel, _currentPage2, J))
                    ' Zero counts as positive: Num = 0 gives "P:00" plus the suffix, and Num = 37
                    ' gives "P:37" plus the suffix.
                    If Num >= 0 Then
                        Cell = RenderTextBitmapBySlot(X, CShort(_fontSpacing(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), "P:" & S1 & W1 & LayerTextThree, _colorGrid04(_currentPanel, _currentPage2, J), _boolGrid06(_currentPanel, _currentPage2, J))
                    Else
                        ' Num is ByVal, so negating it has no effect on the caller. Flipping W1
                        ' and S1 turns -37 into "-37" plus the suffix, and -5 into "-05".
                        Num = CShort(-Num)
                        W1 = CShort(W1 * -1)
                        S1 = CShort(S1 * -1)
                        Cell = RenderTextBitmapBySlot(X, CShort(_fontSpacing(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), "-" & S1 & W1 & LayerTextThree, _colorGrid04(_currentPanel, _currentPage2, J), _boolGrid06(_currentPanel, _currentPage2, J))
                    End If

                    LoadPixelsFromBitmap(Cell)
                End If
            End If
            J = CByte(J + 1)
        Loop
        _selectedSlot = 1
    End Function


    ''' <summary>
    ''' Draws a weekday label for Num into each kind-2 slot whose _boolGrid08 is set, taking the
    ''' text from the item at index Num of one of two combo boxes.
    ''' </summary>
    Public Function RenderWeekdayBitmap(ByVal Num As Byte) As Bitmap
        _currentPanel = panel
        _sourceBitmap = New Bitmap(CShort(_cellWidths2(_currentPanel) * _scaleX(_currentPanel)), CShort(_cellHeights2(_currentPanel) * _scaleY(_currentPanel)), Imaging.PixelFormat.Format24bppRgb)
        For A As Integer = 0 To _primaryData.Length - 1
            _primaryData(A) = 0
        Next
        Dim J As Byte = 1
        Do While J <= 10
            If _cellKinds(_currentPanel, _currentPage2, J) = 2 Then
                _selectedSlot = J
                If _boolGrid08(_currentPanel, _currentPage2, J) = True Then
                    Dim B, C As Short
                    B = CShort(_rightEdge(_currentPanel, _currentPage2, J) - _leftEdge(_currentPanel, _currentPage2, J))
                    C = CShort(_bottomEdge(_currentPanel, _currentPage2, J) - _originY(_currentPanel, _currentPage2, J))
                    Dim Cell As New Bitmap(CInt(B), CInt(C), Imaging.PixelFormat.Format24bppRgb)

                    ' Num from 0 to 6 picks the combo item at that index. Num of 7 or more skips
                    ' drawing, but the blank B by C bitmap is still loaded below.
                    If Num < 7 Then
                        If _boolGrid04(_currentPanel, _currentPage2, J) Then
                            ' _boolGrid04 decides which list the text comes from (EncodingComboBox
                            ' when set, StyleComboBox otherwise) and is also passed as the flag
                            ' argument.
                            Cell = RenderTextBitmapBySlot(CShort(_baseX(_currentPage2, J) + _dotSize(_currentPanel, _currentPage2, J)), CShort(_dotCount(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), EncodingComboBox.Items(Num), _colorGrid03(_currentPanel, _currentPage2, J), _boolGrid04(_currentPanel, _currentPage2, J))
                        Else
                            Cell = RenderTextBitmapBySlot(CShort(_baseX(_currentPage2, J) + _dotSize(_currentPanel, _currentPage2, J)), CShort(_dotCount(_currentPanel, _currentPage2, J) + _frameOffsets(_currentPanel, _currentPage2, J)), _handLength(_currentPanel, _currentPage2, J), _handLength(_currentPanel, _currentPage2, J), StyleComboBox.Items(Num), _colorGrid03(_currentPanel, _currentPage2, J), _boolGrid04(_currentPanel, _currentPage2, J))
                        End If
                    End If

                    ' Called even when Num is out of range, so such slots receive empty pixels
                    ' instead of being left untouched.
                    LoadPixelsFromBitmap(Cell)
                End If
            End If
            J = CByte(J + 1)
        Loop
        _selectedSlot = 1
    End Function


    ''' <summary>
    ''' Each RefreshTimer2 tick calls RefreshPanel, so redraw timing follows that timer's interval.
    ''' </summary>
    Private Sub OnRefreshTimerTick(sender As Object, e As EventArgs) Handles RefreshTimer2.Tick
        RefreshPanel()
    End Sub
End Class
