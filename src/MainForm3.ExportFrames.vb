' Steps through a rotating set of slot bitmaps on a timer, reading each one into a pixel buffer
' and painting a buffer into the preview picture box. When the step count reaches its mark, it
' closes the output stream and gives the UI back. On each WaitTimer tick AdvanceFrame makes a new
' 24bpp preview bitmap and calls PrepareBuffers, which fills one buffer from the next slot. It
' then runs BuildOutputImages and RenderTileLayers and writes the buffer into the preview through
' WriteRows. RefreshPreview repaints the existing preview from the same buffers without advancing
' anything. The methods share _frameIndex2, _currentStep and _currentMark, _phase2, _renderMode
' and the byte buffers, and PrepareBuffers must fill a buffer before that buffer is painted.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Byte index (0 to 255) into _cellWidths2, _cellHeights2, _scaleX and _scaleY, so each of
    ''' those tables needs an entry at this index. It sets the size of every preview bitmap
    ''' AdvanceFrame creates.
    ''' </summary>
    Private _panelIndex As Byte

    ''' <summary>
    ''' Reads the next slot bitmap into the buffer that _renderMode selects: 0 gives _primaryData, 1
    ''' gives _secondaryData, 2 gives _bufferC and 3 gives _bufferD. The four If blocks are
    ''' separate, but none of them changes _renderMode, so at most one runs and at most one slot is
    ''' used per call. Any other mode reads nothing and leaves _frameIndex2 alone.
    ''' </summary>
    Public Sub PrepareBuffers()
        If _renderMode = 0 Then
            Dim ama As Bitmap
            ama = _bitmapSlots(_frameIndex2)
            ' The slot at the current index is taken first, and then the index moves on, going
            ' back to 1 after it reaches _frameCount. With _frameCount = 3 and the index at 2,
            ' successive calls read slots 2, 3, 1, 2. Slot 0 is read only if _frameIndex2 starts
            ' at 0.
            If _frameIndex2 < _frameCount Then _frameIndex2 = _frameIndex2 + 1 Else _frameIndex2 = 1
            Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim bma As Rectangle = New Rectangle(0, 0, ama.Width, ama.Height)
            Dim bmData As Imaging.BitmapData
            ' LockBits with Format24bppRgb gives 3 bytes per pixel whatever the slot's stored
            ' format is. UnlockBits must follow before the bitmap is locked or drawn again.
            bmData = ama.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
            ' The buffer takes packed rows. GDI+ pads each 24bpp row to a multiple of 4 bytes, so
            ' the copy reads one row at a time at the locked stride. For example, width 32 gives
            ' 96-byte rows with no padding, while width 10 gives 30 data bytes inside a 32-byte
            ' stride.
            ' The destination must hold at least Width × Height × 3 bytes of the slot bitmap, or
            ' Marshal.Copy throws on a null or shorter array. For example, a 32 × 16 slot needs
            ' 1536 bytes.
            ReadRows(bmData, _primaryData)
            ' Unlock the bits.

            ama.UnlockBits(bmData)
        End If
        If _renderMode = 1 Then
            Dim amax As Bitmap
            amax = _bitmapSlots(_frameIndex2)
            If _frameIndex2 < _frameCount Then _frameIndex2 = _frameIndex2 + 1 Else _frameIndex2 = 1
            Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim bma As Rectangle = New Rectangle(0, 0, amax.Width, amax.Height)
            Dim bmData As Imaging.BitmapData
            bmData = amax.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
            ' Same steps as mode 0, but the slot goes into _secondaryData, which the mode-1 phases
            ' of AdvanceFrame and RefreshPreview paint.
            ReadRows(bmData, _secondaryData)
            ' Unlock the bits.
            amax.UnlockBits(bmData)

        End If

        If _renderMode = 2 Then
            Dim amay As Bitmap
            amay = _bitmapSlots(_frameIndex2)
            If _frameIndex2 < _frameCount Then _frameIndex2 = _frameIndex2 + 1 Else _frameIndex2 = 1
            Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim bma As Rectangle = New Rectangle(0, 0, amay.Width, amay.Height)
            Dim bmData As Imaging.BitmapData
            bmData = amay.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
            ' _bufferC filled here is the source that phase 3 of AdvanceFrame and RefreshPreview
            ' copies into _secondaryData.
            ReadRows(bmData, _bufferC)
            ' Unlock the bits.
            amay.UnlockBits(bmData)

        End If
        If _renderMode = 3 Then
            Dim amaz As Bitmap
            amaz = _bitmapSlots(_frameIndex2)
            If _frameIndex2 < _frameCount Then _frameIndex2 = _frameIndex2 + 1 Else _frameIndex2 = 1
            Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim bma As Rectangle = New Rectangle(0, 0, amaz.Width, amaz.Height)
            Dim bmData As Imaging.BitmapData
            bmData = amaz.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
            ReadRows(bmData, _bufferD)
            ' Unlock the bits.
            amaz.UnlockBits(bmData)

        End If

        ' Set after any mode, including a mode value that matched no block and read no slot.
        _isComplete = True
    End Sub

    ''' <summary>
    ''' Runs once per WaitTimer tick. A tick either does one step or, once _currentStep has reached
    ''' _currentMark, finishes. A step loads the next slot, runs BuildOutputImages and
    ''' RenderTileLayers and paints a buffer into a new preview. Finishing closes _outputStream,
    ''' sets flags, re-enables the menus and form and stops the timer. With _useAlternateSource off,
    ''' every step uses mode 0 and _primaryData; with it on, _phase2 chooses the mode and the
    ''' buffer.
    ''' </summary>
    Private Sub AdvanceFrame(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WaitTimer.Tick
        ' A new bitmap is made on every tick, the finishing tick included, sized from the tables
        ' at _panelIndex. For cell width 32 with scale X 2 and cell height 16 with scale Y 2 it is
        ' 64 × 32 pixels. That gives a packed size of 64 × 32 × 3 = 6144 bytes, which the painted
        ' buffer must hold.
        _sourceBitmap = New Bitmap(_cellWidths2(_panelIndex) * _scaleX(_panelIndex), _cellHeights2(_panelIndex) * _scaleY(_panelIndex), Imaging.PixelFormat.Format24bppRgb)
        If Not _useAlternateSource Then
            _renderMode = 0
            ' _currentStep goes up by one per working tick until it equals _currentMark. Starting
            ' at 1 with a mark of 5, four ticks do work and the fifth finishes. LoadProgress.Value
            ' throws if the step is outside the bar's Minimum to Maximum range, so the bar must
            ' cover _currentMark.
            If _currentStep < _currentMark Then
                _currentStep = _currentStep + 1
                LoadProgress.Value = _currentStep
                ' Order matters here. PrepareBuffers fills _primaryData for this tick before
                ' BuildOutputImages and RenderTileLayers run and before the buffer is painted
                ' below.
                PrepareBuffers()
                BuildOutputImages()
                RenderTileLayers()
                Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
                Dim bmData As Imaging.BitmapData
                bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
                Dim ptr As IntPtr = bmData.Scan0
                ' Packed size of the preview bitmap, with row padding left out. Stride × Height is
                ' at least this much, so the contiguous read from Scan0 stays inside the locked
                ' area.
                Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
                Dim rgbValues2 As Byte()
                ReDim rgbValues2(bytes - 1)
                System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
                Dim k As Integer
                ' Each byte of rgbValues2 is overwritten with the byte at the same index in
                ' _primaryData, in the blue, green, red order GDI+ uses for 24bpp. The loop runs
                ' to this preview's packed length, not the slot's. So _primaryData must be at
                ' least as long as the 6144 bytes in the example above.
                For k = 0 To rgbValues2.Length - 1 Step 3
                    rgbValues2(k + 0) = _primaryData(k + 0)
                    rgbValues2(k + 1) = _primaryData(k + 1)
                    rgbValues2(k + 2) = _primaryData(k + 2)

                Next
                ' WriteRows places each packed row at the locked stride, so any padding bytes at
                ' the end of a row keep their old values.
                WriteRows(rgbValues2, bmData)
                ' Unlock the bits.
                _sourceBitmap.UnlockBits(bmData)
                ' Assigned only after UnlockBits, because GDI+ cannot draw a bitmap while its bits
                ' are locked.
                PointerPictureBox.Image = _sourceBitmap
                ' DispatchPanelAction runs after the preview is painted. It does so on this path
                ' and in alternate phases 1, 2 and 3, but not in phase 0.
                DispatchPanelAction()

            Else
                Dim k As Integer
                ' Finishing branch: it runs once _currentStep equals _currentMark and resets
                ' _pageState.
                _pageState = 0
                If _cellWidths2(_panelIndex) > 0 Then
                    For k = 0 To 90112 Step 1
                    Next

                Else
                    For k = 0 To 45056 Step 1
                    Next
                End If

                ' The output stream is flushed and closed while the timer is still enabled. A
                ' WinForms timer ticks on the UI thread, so no other tick runs in the middle of
                ' this branch.
                _outputStream.Flush()
                _outputStream.Close()
                ' Flag entries 1 through 10 are set to 1; entry 0 is not touched.
                For k = 1 To 10
                    _flagTable(k) = 1
                Next
                ShowVisiblePieces()
                FooterPanel.Enabled = True
                MainToolStrip.Enabled = True
                ' Disabling the timer ends the ticks. Setting _currentStep back to 1 makes the
                ' next run count again from the start.
                WaitTimer.Enabled = False
                TopMenuStrip.Enabled = True
                _currentStep = 1
                LoadProgress.Visible = False
                Me.Enabled = True
                ' On this path SaveCurrentSheet runs before the status text is set. Alternate
                ' phases 1 and 3 call it after the status text, and phases 0 and 2 do not call it
                ' when finishing.
                SaveCurrentSheet()
                StatusTextLabel.Text = SettingKeys.GetValue(ChrW(31))
                LoadSlotImages()

            End If

        Else
            ' Alternate source: the blocks test only _phase2, and none of them changes it before
            ' the update at the end, so exactly one block, or none, runs per tick. Phases 0 and 3
            ' use mode 0 and _primaryData; phases 1 and 2 use mode 1 and _secondaryData.
            If _phase2 = 0 Then
                _renderMode = 0
                If _currentStep < _currentMark Then
                    _currentStep = _currentStep + 1
                    LoadProgress.Value = _currentStep
                    PrepareBuffers()
                    BuildOutputImages()
                    RenderTileLayers()
                    Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                    Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
                    Dim bmData As Imaging.BitmapData
                    bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
                    Dim ptr As IntPtr = bmData.Scan0
                    Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
                    Dim rgbValues2 As Byte()
                    ReDim rgbValues2(bytes - 1)
                    System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
                    Dim k As Integer
                    For k = 0 To rgbValues2.Length - 1 Step 3
                        rgbValues2(k + 0) = _primaryData(k + 0)
                        rgbValues2(k + 1) = _primaryData(k + 1)
                        rgbValues2(k + 2) = _primaryData(k + 2)

                    Next
                    WriteRows(rgbValues2, bmData)
                    ' Unlock the bits.
                    _sourceBitmap.UnlockBits(bmData)
                    PointerPictureBox.Image = _sourceBitmap

                Else
                    Dim k As Integer
                    _pageState = 0
                    If _cellWidths2(_panelIndex) > 0 Then
                        For k = 0 To 90112 Step 1
                        Next

                    Else
                        For k = 0 To 45056 Step 1
                        Next
                    End If

                    _outputStream.Flush()
                    _outputStream.Close()
                    For k = 1 To 10
                        _flagTable(k) = 1
                    Next
                    ShowVisiblePieces()
                    FooterPanel.Enabled = True
                    MainToolStrip.Enabled = True
                    WaitTimer.Enabled = False
                    TopMenuStrip.Enabled = True
                    _currentStep = 1
                    LoadProgress.Visible = False
                    Me.Enabled = True
                    StatusTextLabel.Text = SettingKeys.GetValue(ChrW(31))
                    LoadSlotImages()

                End If

            End If

            ' Mode 1 makes PrepareBuffers fill _secondaryData, so the buffer painted here is the
            ' one that same call just loaded.
            If _phase2 = 1 Then
                _renderMode = 1
                If _currentStep < _currentMark Then
                    _currentStep = _currentStep + 1
                    LoadProgress.Value = _currentStep
                    PrepareBuffers()
                    BuildOutputImages()
                    RenderTileLayers()
                    Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                    Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
                    Dim bmData As Imaging.BitmapData
                    bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
                    Dim ptr As IntPtr = bmData.Scan0
                    Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
                    Dim rgbValues2 As Byte()
                    ReDim rgbValues2(bytes - 1)
                    System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
                    Dim k As Integer
                    For k = 0 To rgbValues2.Length - 1 Step 3
                        rgbValues2(k + 0) = _secondaryData(k + 0)
                        rgbValues2(k + 1) = _secondaryData(k + 1)
                        rgbValues2(k + 2) = _secondaryData(k + 2)

                    Next
                    WriteRows(rgbValues2, bmData)
                    ' Unlock the bits.
                    _sourceBitmap.UnlockBits(bmData)
                    PointerPictureBox.Image = _sourceBitmap
                    DispatchPanelAction()

                Else
                    Dim k As Integer
                    _pageState = 0
                    If _cellWidths2(_panelIndex) > 0 Then
                        For k = 0 To 90112 Step 1
                        Next

                    Else
                        For k = 0 To 45056 Step 1
                        Next
                    End If

                    _outputStream.Flush()
                    _outputStream.Close()
                    For k = 1 To 10
                        _flagTable(k) = 1
                    Next
                    ShowVisiblePieces()
                    FooterPanel.Enabled = True
                    MainToolStrip.Enabled = True
                    WaitTimer.Enabled = False
                    TopMenuStrip.Enabled = True
                    _currentStep = 1
                    LoadProgress.Visible = False
                    Me.Enabled = True
                    StatusTextLabel.Text = SettingKeys.GetValue(ChrW(31))
                    SaveCurrentSheet()
                    LoadSlotImages()


                End If


            End If
            ' Same steps as phase 1, mode 1 and _secondaryData. The difference is that its
            ' finishing branch does not call SaveCurrentSheet.
            If _phase2 = 2 Then
                _renderMode = 1
                If _currentStep < _currentMark Then
                    _currentStep = _currentStep + 1
                    LoadProgress.Value = _currentStep
                    PrepareBuffers()
                    BuildOutputImages()
                    RenderTileLayers()
                    Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                    Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
                    Dim bmData As Imaging.BitmapData
                    bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
                    Dim ptr As IntPtr = bmData.Scan0
                    Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
                    Dim rgbValues2 As Byte()
                    ReDim rgbValues2(bytes - 1)
                    System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
                    Dim k As Integer
                    For k = 0 To rgbValues2.Length - 1 Step 3
                        rgbValues2(k + 0) = _secondaryData(k + 0)
                        rgbValues2(k + 1) = _secondaryData(k + 1)
                        rgbValues2(k + 2) = _secondaryData(k + 2)

                    Next
                    WriteRows(rgbValues2, bmData)
                    ' Unlock the bits.
                    _sourceBitmap.UnlockBits(bmData)
                    PointerPictureBox.Image = _sourceBitmap
                    DispatchPanelAction()

                Else
                    Dim k As Integer
                    _pageState = 0
                    If _cellWidths2(_panelIndex) > 0 Then
                        For k = 0 To 90112 Step 1
                        Next

                    Else
                        For k = 0 To 45056 Step 1
                        Next
                    End If

                    _outputStream.Flush()
                    _outputStream.Close()
                    For k = 1 To 10
                        _flagTable(k) = 1
                    Next
                    ShowVisiblePieces()
                    FooterPanel.Enabled = True
                    MainToolStrip.Enabled = True
                    WaitTimer.Enabled = False
                    TopMenuStrip.Enabled = True
                    _currentStep = 1
                    LoadProgress.Visible = False
                    Me.Enabled = True
                    StatusTextLabel.Text = SettingKeys.GetValue(ChrW(31))
                    LoadSlotImages()


                End If


            End If


            ' Mode 0 with _primaryData, like phase 0. After the paint it also copies _bufferC into
            ' _secondaryData and then calls DispatchPanelAction.
            If _phase2 = 3 Then
                _renderMode = 0
                If _currentStep < _currentMark Then
                    _currentStep = _currentStep + 1
                    LoadProgress.Value = _currentStep
                    PrepareBuffers()
                    BuildOutputImages()
                    RenderTileLayers()
                    Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                    Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
                    Dim bmData As Imaging.BitmapData
                    bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
                    Dim ptr As IntPtr = bmData.Scan0
                    Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
                    Dim rgbValues2 As Byte()
                    ReDim rgbValues2(bytes - 1)
                    System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
                    Dim k As Integer
                    For k = 0 To rgbValues2.Length - 1 Step 3
                        rgbValues2(k + 0) = _primaryData(k + 0)
                        rgbValues2(k + 1) = _primaryData(k + 1)
                        rgbValues2(k + 2) = _primaryData(k + 2)

                    Next
                    WriteRows(rgbValues2, bmData)
                    ' Unlock the bits.
                    _sourceBitmap.UnlockBits(bmData)
                    PointerPictureBox.Image = _sourceBitmap

                    ' The length comes from this tick's preview bitmap, so _bufferC and
                    ' _secondaryData must each hold that many bytes. The copy happens after the
                    ' paint, so this tick's preview is not affected by it.
                    For k = 0 To rgbValues2.Length - 1 Step 3
                        _secondaryData(k + 0) = _bufferC(k + 0)
                        _secondaryData(k + 1) = _bufferC(k + 1)
                        _secondaryData(k + 2) = _bufferC(k + 2)

                    Next
                    DispatchPanelAction()

                Else
                    Dim k As Integer
                    _pageState = 0
                    If _cellWidths2(_panelIndex) > 0 Then
                        For k = 0 To 90112 Step 1
                        Next

                    Else
                        For k = 0 To 45056 Step 1
                        Next
                    End If

                    _outputStream.Flush()
                    _outputStream.Close()
                    For k = 1 To 10
                        _flagTable(k) = 1
                    Next
                    ShowVisiblePieces()
                    FooterPanel.Enabled = True
                    MainToolStrip.Enabled = True
                    WaitTimer.Enabled = False
                    TopMenuStrip.Enabled = True
                    _currentStep = 1
                    LoadProgress.Visible = False
                    Me.Enabled = True
                    StatusTextLabel.Text = SettingKeys.GetValue(ChrW(31))
                    SaveCurrentSheet()
                    LoadSlotImages()


                End If
            End If
            ' Trace of the counter: 0 becomes 1, and 1 becomes 2, which is reset to 0. Starting
            ' from 0 or 1, ticks therefore alternate between phase 0 (primary) and phase 1
            ' (secondary). Starting from 2 gives phase 2, then phase 3; after 3 the value is 4,
            ' and no phase block matches any later tick.
            _phase2 = _phase2 + 1
            If _phase2 = 2 Then _phase2 = 0
            _busy = True
            _busy = False
        End If
    End Sub
    ''' <summary>
    ''' Repaints the current preview bitmap from a buffer chosen the same way as in AdvanceFrame. It
    ''' does not call PrepareBuffers, change _currentStep or change _phase2. _sourceBitmap must
    ''' already exist from an earlier tick. The value it reads for _phase2 has already been
    ''' advanced, so after a tick in phase 0 the counter is 1 and this paints _secondaryData.
    ''' </summary>
    Public Sub RefreshPreview()
        If Not _useAlternateSource Then
            Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
            Dim bmData As Imaging.BitmapData
            bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
            Dim ptr As IntPtr = bmData.Scan0
            ' Same packed size as in AdvanceFrame, taken from the existing preview bitmap. The
            ' buffer read below must be at least this long.
            Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
            Dim rgbValues2 As Byte()
            ReDim rgbValues2(bytes - 1)
            System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
            Dim k As Integer
            ' Without the alternate source, only _primaryData is shown, matching the mode-0 steps
            ' AdvanceFrame takes in that case.
            For k = 0 To rgbValues2.Length - 1 Step 3
                rgbValues2(k + 0) = _primaryData(k + 0)
                rgbValues2(k + 1) = _primaryData(k + 1)
                rgbValues2(k + 2) = _primaryData(k + 2)

            Next
            WriteRows(rgbValues2, bmData)
            ' Unlock the bits.
            _sourceBitmap.UnlockBits(bmData)
            PointerPictureBox.Image = _sourceBitmap
        Else
            ' Phases 0 and 3 paint _primaryData and phases 1 and 2 paint _secondaryData. The
            ' separate If blocks are exclusive because _phase2 does not change inside them.
            If _phase2 = 0 Then
                Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
                Dim bmData As Imaging.BitmapData
                bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
                Dim ptr As IntPtr = bmData.Scan0
                Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
                Dim rgbValues2 As Byte()
                ReDim rgbValues2(bytes - 1)
                System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
                Dim k As Integer
                For k = 0 To rgbValues2.Length - 1 Step 3
                    rgbValues2(k + 0) = _primaryData(k + 0)
                    rgbValues2(k + 1) = _primaryData(k + 1)
                    rgbValues2(k + 2) = _primaryData(k + 2)

                Next
                WriteRows(rgbValues2, bmData)
                ' Unlock the bits.
                _sourceBitmap.UnlockBits(bmData)
                PointerPictureBox.Image = _sourceBitmap
            End If
            ' Shows the secondary buffer, which is the one a phase-1 or phase-2 tick loaded
            ' through mode 1.
            If _phase2 = 1 Then
                Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
                Dim bmData As Imaging.BitmapData
                bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
                Dim ptr As IntPtr = bmData.Scan0
                Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
                Dim rgbValues2 As Byte()
                ReDim rgbValues2(bytes - 1)
                System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
                Dim k As Integer
                For k = 0 To rgbValues2.Length - 1 Step 3
                    rgbValues2(k + 0) = _secondaryData(k + 0)
                    rgbValues2(k + 1) = _secondaryData(k + 1)
                    rgbValues2(k + 2) = _secondaryData(k + 2)

                Next
                WriteRows(rgbValues2, bmData)
                ' Unlock the bits.
                _sourceBitmap.UnlockBits(bmData)
                PointerPictureBox.Image = _sourceBitmap
            End If
            If _phase2 = 2 Then
                Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
                Dim bmData As Imaging.BitmapData
                bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
                Dim ptr As IntPtr = bmData.Scan0
                Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
                Dim rgbValues2 As Byte()
                ReDim rgbValues2(bytes - 1)
                System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
                Dim k As Integer
                For k = 0 To rgbValues2.Length - 1 Step 3
                    rgbValues2(k + 0) = _secondaryData(k + 0)
                    rgbValues2(k + 1) = _secondaryData(k + 1)
                    rgbValues2(k + 2) = _secondaryData(k + 2)

                Next
                WriteRows(rgbValues2, bmData)
                ' Unlock the bits.
                _sourceBitmap.UnlockBits(bmData)
                PointerPictureBox.Image = _sourceBitmap
            End If
            ' Phase 3 paints _primaryData here, while AdvanceFrame's phase 3 copies _bufferC into
            ' _secondaryData only after its own paint.
            If _phase2 = 3 Then
                Dim format2 As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                Dim bma As Rectangle = New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height)
                Dim bmData As Imaging.BitmapData
                bmData = _sourceBitmap.LockBits(bma, Imaging.ImageLockMode.ReadWrite, format2)
                Dim ptr As IntPtr = bmData.Scan0
                Dim bytes As Integer = _sourceBitmap.Width * _sourceBitmap.Height * 3
                Dim rgbValues2 As Byte()
                ReDim rgbValues2(bytes - 1)
                System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues2, 0, bytes)
                Dim k As Integer
                For k = 0 To rgbValues2.Length - 1 Step 3
                    rgbValues2(k + 0) = _primaryData(k + 0)
                    rgbValues2(k + 1) = _primaryData(k + 1)
                    rgbValues2(k + 2) = _primaryData(k + 2)

                Next

                WriteRows(rgbValues2, bmData)
                ' Unlock the bits.
                _sourceBitmap.UnlockBits(bmData)
                PointerPictureBox.Image = _sourceBitmap

                ' After the paint, _bufferC is copied into _secondaryData, as in phase 3 of
                ' AdvanceFrame. A later paint from _secondaryData in phase 1 or 2 then shows
                ' _bufferC's bytes. The length comes from the preview bitmap, so both buffers need
                ' that many bytes.
                For k = 0 To rgbValues2.Length - 1 Step 3
                    _secondaryData(k + 0) = _bufferC(k + 0)
                    _secondaryData(k + 1) = _bufferC(k + 1)
                    _secondaryData(k + 2) = _bufferC(k + 2)

                Next
            End If


        End If

    End Sub

    ''' <summary>
    ''' Copies the locked rows into a buffer of packed rows (Width × 3 bytes each), leaving out
    ''' the padding GDI+ adds to each row.
    ''' </summary>
    Private Shared Sub ReadRows(ByVal bmData As Imaging.BitmapData, ByVal buffer As Byte())
        ' Row r is read from Scan0 + r × Stride into buffer offset r × Width × 3, copying Width ×
        ' 3 bytes. With width 10 and stride 32, row 2 reads from Scan0 + 64 into buffer bytes 60
        ' to 89. CLng keeps the pointer arithmetic in 64 bits. The buffer must hold Height × Width
        ' × 3 bytes.
        For row As Integer = 0 To bmData.Height - 1
            System.Runtime.InteropServices.Marshal.Copy(New IntPtr(bmData.Scan0.ToInt64() + CLng(row) * bmData.Stride), buffer, row * bmData.Width * 3, bmData.Width * 3)
        Next
    End Sub

    ''' <summary>
    ''' Copies a buffer of packed rows back into the locked rows at their stride.
    ''' </summary>
    Private Shared Sub WriteRows(ByVal buffer As Byte(), ByVal bmData As Imaging.BitmapData)
        ' This mirrors ReadRows: row r comes from buffer offset r × Width × 3 and goes to Scan0 +
        ' r × Stride. The buffer offset is computed as an Integer, so Width × Height × 3 must fit
        ' in Int32.
        For row As Integer = 0 To bmData.Height - 1
            System.Runtime.InteropServices.Marshal.Copy(buffer, row * bmData.Width * 3, New IntPtr(bmData.Scan0.ToInt64() + CLng(row) * bmData.Stride), bmData.Width * 3)
        Next
    End Sub
End Class
