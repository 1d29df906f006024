' Builds an animation sequence from the first source frame and wires up the form's style and
' preset controls. RenderFrames copies the source's 24-bit pixels into a byte buffer once. It then
' builds each frame by copying bytes from that buffer into a fresh locked bitmap, stores it in
' _renderedFrames, and finishes with _frameIndex at 0 and _frameCount at the last stored index.
' Its two loops share _offsetX and _offsetY3: the first drops vertical strips from above into
' place, right to left, and the second slides the block left of _offsetX down past the bottom,
' narrowing it by a strip each cycle. The style handlers update _fontStyle, the saved font name or
' _fileCounter, then refresh _statusText and enable RefreshTimer3, while the preset buttons
' forward a fixed number to HandleCommand.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports WindowsApplication1

Partial Public NotInheritable Class AnimationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs synchronously until both loops exit, so every frame is built before EnableControls is
    ''' called. _renderedFrames must have room for every frame produced, a count that grows with the
    ''' number of strips (AnimationWidth / 16 columns each) and shrinks as more rows are moved per
    ''' frame.
    ''' </summary>
    Public Sub RenderFrames()
        _isRunning = True
        _frameIndex = 0
        ' _frameIndex is set to 0 again after RenderFrame returns, so storing always starts at
        ' slot 0 whatever that call leaves in it.
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _frameIndex = 0
        _sourceImage = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
        ' The pixels come from the first entry of _sourceFrames; every later read uses the byte
        ' copy taken below, not this bitmap.
        _sourceImage = _sourceFrames(0)
        Dim BM_ScreenDATA As System.Drawing.Imaging.BitmapData
        Dim BM_ScreenStart As Integer
        Dim GRABsbyteSpla1 As IntPtr
        Dim PixelFormatSschils = Imaging.PixelFormat.Format24bppRgb
        Dim RectSchils = New Rectangle(0, 0, _sourceImage.Width, _sourceImage.Height)
        ' Locking as Format24bppRgb gives 3 bytes per pixel in blue, green, red order, whatever
        ' the bitmap's own format is.
        BM_ScreenDATA = _sourceImage.LockBits(RectSchils, Imaging.ImageLockMode.ReadWrite, PixelFormatSschils)
        GRABsbyteSpla1 = BM_ScreenDATA.Scan0
        ' Each 24-bit row is padded up to a multiple of 4 bytes, and that padding equals Width Mod
        ' 4. For Width 5 a row is 15 bytes plus 1, so 16; for Width 6 it is 18 plus 2, so 20. The
        ' total is therefore stride times height.
        BM_ScreenStart = (_sourceImage.Width * _sourceImage.Height * 3) + ((_sourceImage.Width Mod 4) * _sourceImage.Height)
        Dim SplashSbyte(BM_ScreenStart - 1) As Byte
        ' SplashSbyte is the source that every frame below reads from.
        Marshal.Copy(GRABsbyteSpla1, SplashSbyte, 0, BM_ScreenStart)
        Marshal.Copy(SplashSbyte, 0, GRABsbyteSpla1, BM_ScreenStart)
        _sourceImage.UnlockBits(BM_ScreenDATA)

        Dim linewidth1 As Integer
        ' Same stride as above, and it is used to index both the source buffer and each frame
        ' buffer, so the indices only line up when the frame bitmaps have the source's width.
        linewidth1 = ((_sourceImage.Width * 3) + (_sourceImage.Width Mod 4))

        While True
            ' Each pass allocates a fresh bitmap, so any byte not written below keeps the new
            ' bitmap's initial value.
            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            Dim BM_SquareDATA As System.Drawing.Imaging.BitmapData
            Dim BM_SquareStart As Integer
            Dim GRABsbyteSpla As IntPtr
            Dim PixelFormatSschil = Imaging.PixelFormat.Format24bppRgb
            Dim RectSchil = New Rectangle(0, 0, _currentFrame.Width, _currentFrame.Height)
            BM_SquareDATA = _currentFrame.LockBits(RectSchil, Imaging.ImageLockMode.ReadWrite, PixelFormatSschil)
            GRABsbyteSpla = BM_SquareDATA.Scan0
            BM_SquareStart = ((_currentFrame.Width * _currentFrame.Height * 3) + (_currentFrame.Width Mod 4) * _currentFrame.Height)
            Dim Squaresbyte(BM_SquareStart - 1) As Byte
            Marshal.Copy(GRABsbyteSpla, Squaresbyte, 0, BM_SquareStart)

            ' For each row, columns from the right edge down to _offsetX are copied unmoved, so
            ' strips already placed stay put. Then the strip just left of _offsetX is copied
            ' shifted down by _offsetY3 rows.
            For _pixelY = 0 To _sourceImage.Height - 1
                For _pixelX = _sourceImage.Width - 1 To _offsetX Step -1
                    If _pixelY < _canvasBitmap.Height And _pixelY >= 0 Then
                        _rowIndex = _pixelY
                        _columnIndex = _pixelX
                        Dim idx As Integer = ((_rowIndex * linewidth1)) + ((_columnIndex * 3))
                        Squaresbyte(idx + 2) = SplashSbyte(idx + 2)
                        Squaresbyte(idx + 1) = SplashSbyte(idx + 1)
                        Squaresbyte(idx) = SplashSbyte(idx)
                    End If
                Next

                ' Example: AnimationWidth 320 gives 20-column strips, so with _offsetX 300 this
                ' covers columns 299 down to 280.
                For _pixelX = _offsetX - 1 To _offsetX - Settings1.Default.AnimationWidth / 16 Step -1
                    ' Rows whose shifted position falls outside the canvas are skipped, so while
                    ' _offsetY3 is negative the strip shows only partly and enters from the top.
                    If _pixelY + _offsetY3 < _canvasBitmap.Height And _pixelY + _offsetY3 >= 0 Then
                        _rowIndex = _pixelY
                        _columnIndex = _pixelX
                        Dim idx1 As Integer = ((_rowIndex * linewidth1)) + ((_columnIndex * 3))
                        _rowIndex = _pixelY + _offsetY3
                        Dim idx2 As Integer = ((_rowIndex * linewidth1)) + ((_columnIndex * 3))
                        Squaresbyte(idx2 + 2) = SplashSbyte(idx1 + 2)
                        Squaresbyte(idx2 + 1) = SplashSbyte(idx1 + 1)
                        Squaresbyte(idx2 + 0) = SplashSbyte(idx1 + 0)
                    End If
                Next
            Next

            ' A strip is settled once _offsetY3 reaches 0 or more, and the next strip then starts
            ' a full image height above the frame. Example: AnimationHeight 220 gives 20 rows per
            ' unit of speed; with speed 2 a strip starting at -220 is drawn at -220, -180, -140,
            ' -100, -60, -20 and 20 before it settles.
            If _offsetY3 >= 0 Then
                _offsetY3 = 0
                ' The loop ends when the next strip's left edge would fall below column 8. It
                ' leaves before the byte copy and store below, so that last pass adds no frame.
                If _offsetX - (Settings1.Default.AnimationWidth / 16) >= 8 Then
                    _offsetY3 = -_sourceImage.Height
                    _offsetX = _offsetX - (Settings1.Default.AnimationWidth / 16)
                Else
                    Exit While
                End If
            Else
                _offsetY3 = _offsetY3 + (speed * (Settings1.Default.AnimationHeight / 11))
            End If

            ' The built bytes are written back before unlocking, and only then is the bitmap
            ' stored.
            Marshal.Copy(Squaresbyte, 0, GRABsbyteSpla, BM_SquareStart)
            _currentFrame.UnlockBits(BM_SquareDATA)
            _renderedFrames(_frameIndex) = _currentFrame
            _frameIndex = _frameIndex + 1
        End While
        ' The second phase starts with the whole width as the moving block and no vertical shift.
        _offsetY3 = 0
        _offsetX = _sourceImage.Width - 1
        While (True)
            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            Dim BM_SquareDATA As System.Drawing.Imaging.BitmapData
            Dim BM_SquareStart As Integer
            Dim GRABsbyteSpla As IntPtr
            Dim PixelFormatSschil = Imaging.PixelFormat.Format24bppRgb
            Dim RectSchil = New Rectangle(0, 0, _currentFrame.Width, _currentFrame.Height)
            BM_SquareDATA = _currentFrame.LockBits(RectSchil, Imaging.ImageLockMode.ReadWrite, PixelFormatSschil)
            GRABsbyteSpla = BM_SquareDATA.Scan0
            BM_SquareStart = ((_currentFrame.Width * _currentFrame.Height * 3) + (_currentFrame.Width Mod 4) * _currentFrame.Height)
            Dim Squaresbyte(BM_SquareStart - 1) As Byte
            Marshal.Copy(GRABsbyteSpla, Squaresbyte, 0, BM_SquareStart)
            For _pixelY = 0 To _sourceImage.Height - 1
                ' Columns 0 to _offsetX are first copied in place, then columns _offsetX - 1 down
                ' to 0 are copied again shifted down by _offsetY3. The shifted block is therefore
                ' drawn over the unmoved one, and columns right of _offsetX stay blank.
                For _pixelX = 0 To _offsetX
                    If _pixelY < _currentFrame.Height And _pixelY >= 0 Then
                        _rowIndex = _pixelY
                        _columnIndex = _pixelX
                        Dim idx As Integer = ((_rowIndex * linewidth1)) + ((_columnIndex * 3))
                        Squaresbyte(idx + 2) = SplashSbyte(idx + 2)
                        Squaresbyte(idx + 1) = SplashSbyte(idx + 1)
                        Squaresbyte(idx) = SplashSbyte(idx)
                    End If
                Next
                For _pixelX = _offsetX - 1 To 0 Step -1
                    If _pixelY + _offsetY3 < _currentFrame.Height And _pixelY + _offsetY3 >= 0 Then
                        _rowIndex = _pixelY
                        _columnIndex = _pixelX
                        Dim currentpixel As Integer = ((_rowIndex * linewidth1))
                        Dim pixeloffset As Integer = ((_columnIndex * 3))
                        _rowIndex = _pixelY + _offsetY3
                        Dim currentpixel1 As Integer = ((_rowIndex * linewidth1))
                        ' These checks keep both the source and the target index inside the
                        ' buffers. A combined index of 0 fails the > 0 test, so the first byte
                        ' triple of the buffer is never copied here.
                        If currentpixel + pixeloffset > 0 Then
                            If currentpixel1 + pixeloffset > 0 Then
                                If currentpixel + pixeloffset + 2 < BM_SquareStart Then
                                    If currentpixel1 + pixeloffset + 2 < BM_SquareStart Then

                                        Squaresbyte(currentpixel1 + pixeloffset + 2) = SplashSbyte(currentpixel + pixeloffset + 2)
                                        Squaresbyte(currentpixel1 + pixeloffset + 1) = SplashSbyte(currentpixel + pixeloffset + 1)
                                        Squaresbyte(currentpixel1 + pixeloffset + 0) = SplashSbyte(currentpixel + pixeloffset + 0)

                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next


            ' Here a cycle ends only after the block has moved below the last row; the next,
            ' narrower block starts a full height above. The loop stops once the narrowed _offsetX
            ' would no longer be above 0.
            If _offsetY3 > _sourceImage.Height - 1 Then
                _offsetY3 = 0
                If _offsetX - (Settings1.Default.AnimationWidth / 16) > 0 Then
                    _offsetY3 = -_sourceImage.Height
                    _offsetX = _offsetX - (Settings1.Default.AnimationWidth / 16)
                Else
                    Exit While
                End If
            Else
                _offsetY3 = _offsetY3 + (speed * (Settings1.Default.AnimationHeight / 11))
            End If

            Marshal.Copy(Squaresbyte, 0, GRABsbyteSpla, BM_SquareStart)
            _currentFrame.UnlockBits(BM_SquareDATA)
            _renderedFrames(_frameIndex) = _currentFrame
            _frameIndex = _frameIndex + 1
        End While

        ' _frameCount holds the index of the last stored frame, not the number of frames: with
        ' frames stored in slots 0 to 41 it is 41.
        _frameCount = _frameIndex - 1
        _frameIndex = 0
        EnableControls()
    End Sub

    ''' <summary>
    ''' Each preset handler forwards a fixed code to HandleCommand, and that number is the only
    ''' thing that differs between them.
    ''' </summary>
    Private Sub OnPreset300Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles DeselectButton.Click
        HandleCommand(300)
    End Sub
    Private Sub OnPreset14Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton05.Click
        HandleCommand(14)
    End Sub
    Private Sub OnPreset34Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton18.Click
        HandleCommand(34)
    End Sub
    Private Sub OnPreset35Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton19.Click
        HandleCommand(35)
    End Sub
    Private Sub OnPreset36Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton20.Click
        HandleCommand(36)
    End Sub
    ''' <summary>
    ''' The font name is saved only if a Font can be built from it at size 10 with the current
    ''' _fontStyle. Any exception is swallowed, which leaves the saved name unchanged.
    ''' </summary>
    Private Sub ApplyFontClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles LanguageComboBox.SelectedIndexChanged
        _statusText = Localizer.GetString("")
        Try
            Dim NetworkFont As New Font(LanguageComboBox.Text, 10, _fontStyle)
            Settings1.Default.fontef = LanguageComboBox.Text
            Settings1.Default.Save()
        Catch ex As Exception
        End Try
        ' ThresholdInput.Value is scaled by 20, so 2.5 becomes 50. Convert.ToInt16 rounds to a
        ' whole number and throws OverflowException when the scaled value exceeds the Int16 range.
        _frameDelay = Convert.ToInt16(ThresholdInput.Value * 20)
        RefreshTimer3.Enabled = True
    End Sub
    Private Sub ToggleBoldClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles ZoomOutButton.Click
        ' Testing, clearing and setting the FontStyle bit flags leaves the other styles as they
        ' are, so Bold plus Italic toggled here becomes Italic. Azure marks the style off and
        ' CornflowerBlue marks it on.
        If (_fontStyle And FontStyle.Bold) Then
            _fontStyle = _fontStyle And Not FontStyle.Bold
            ZoomOutButton.BackColor = Color.Azure
        Else
            _fontStyle = _fontStyle Or FontStyle.Bold
            ZoomOutButton.BackColor = Color.CornflowerBlue
        End If
        _statusText = Localizer.GetString("")
        _frameDelay = Convert.ToInt16(ThresholdInput.Value * 20)
        RefreshTimer3.Enabled = True
    End Sub
    Private Sub ToggleItalicClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles ZoomInButton.Click
        ' Same flag toggle for Italic, with the button colour tracking the new state.
        If (_fontStyle And FontStyle.Italic) Then

            _fontStyle = _fontStyle And Not FontStyle.Italic
            ZoomInButton.BackColor = Color.Azure
        Else
            _fontStyle = _fontStyle Or FontStyle.Italic
            ZoomInButton.BackColor = Color.CornflowerBlue
        End If
        _statusText = Localizer.GetString("")
        _frameDelay = Convert.ToInt16(ThresholdInput.Value * 20)
        RefreshTimer3.Enabled = True
    End Sub
    Private Sub ToggleUnderlineClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles PrintButton.Click
        ' Same flag toggle for Underline; the delay and timer steps match the other style
        ' handlers.
        If (_fontStyle And FontStyle.Underline) Then

            _fontStyle = _fontStyle And Not FontStyle.Underline
            PrintButton.BackColor = Color.Azure
        Else
            _fontStyle = _fontStyle Or FontStyle.Underline
            PrintButton.BackColor = Color.CornflowerBlue
        End If
        _statusText = Localizer.GetString("")
        _frameDelay = Convert.ToInt16(ThresholdInput.Value * 20)
        RefreshTimer3.Enabled = True
    End Sub
    Private Sub ToggleStrikeoutClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles PreviousButton.Click
        ' Same flag toggle for Strikeout.
        If (_fontStyle And FontStyle.Strikeout) Then

            _fontStyle = _fontStyle And Not FontStyle.Strikeout
            PreviousButton.BackColor = Color.Azure
        Else
            _fontStyle = _fontStyle Or FontStyle.Strikeout
            PreviousButton.BackColor = Color.CornflowerBlue
        End If
        _statusText = Localizer.GetString("")
        _frameDelay = Convert.ToInt16(ThresholdInput.Value * 20)
        RefreshTimer3.Enabled = True
    End Sub
    ''' <summary>
    ''' Resets _fileCounter to 0; unlike the style handlers it leaves _frameDelay unchanged.
    ''' </summary>
    Private Sub ResetModeClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles SortComboBox.SelectedIndexChanged
        _fileCounter = 0
        _statusText = Localizer.GetString("")
        RefreshTimer3.Enabled = True
    End Sub
    ''' <summary>
    ''' Recomputes _frameDelay from ThresholdInput the same way as the style handlers before
    ''' enabling the timer.
    ''' </summary>
    Private Sub RefreshTextClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles EnableCheckBox.CheckedChanged
        _statusText = Localizer.GetString("")
        _frameDelay = Convert.ToInt16(ThresholdInput.Value * 20)
        RefreshTimer3.Enabled = True
    End Sub
    Private Sub OnPreset43Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton24.Click
        HandleCommand(43)
    End Sub
    Private Sub OnPreset44Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton25.Click
        HandleCommand(44)
    End Sub
    Private Sub OnPreset45Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton26.Click
        HandleCommand(45)
    End Sub
    Private Sub OnPreset40Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton21.Click
        HandleCommand(40)
    End Sub
    Private Sub OnPreset41Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton22.Click
        HandleCommand(41)
    End Sub
    Private Sub OnPreset42Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton23.Click
        HandleCommand(42)
    End Sub
    Private Sub OnPreset46Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton27.Click
        HandleCommand(46)
    End Sub
    Private Sub OnPreset47Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton28.Click
        HandleCommand(47)
    End Sub
    Private Sub OnPreset48Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton29.Click
        HandleCommand(48)
    End Sub
    Private Sub OnPreset49Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton30.Click
        HandleCommand(49)
    End Sub
    Private Sub OnPreset50Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton31.Click
        HandleCommand(50)
    End Sub
    Private Sub OnPreset51Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton32.Click
        HandleCommand(51)
    End Sub
    Private Sub OnPreset103Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton41.Click
        HandleCommand(103)
    End Sub
    Private Sub OnPreset100Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ActionButton40.Click
        HandleCommand(100)
    End Sub
    ''' <summary>
    ''' Refreshes _statusText and enables RefreshTimer3 without touching _frameDelay or the font
    ''' state.
    ''' </summary>
    Private Sub ClearTextClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles ThemeComboBox.SelectedIndexChanged
        _statusText = Localizer.GetString("")
        RefreshTimer3.Enabled = True
    End Sub

End Class
