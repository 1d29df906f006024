' Drives an animated preview in a picture box, sized and placed from the saved animation width and
' height when the form loads. Most control handlers re-arm MonitorTimer, whose tick measures the
' message text in the chosen font, turns that size into placement fields and then starts
' AnimationTimer. FrameTimer's tick steps through Sprites, and after a modification it first
' copies every non-black sprite pixel over a fresh background bitmap. Dragging on the picture box
' nudges Total and Processed one unit at a time and re-renders at once. Option changes set
' IsReady, rewind _frameIndex to 1 and call Animate, and all these handlers share state only
' through the form's fields.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports WindowsApplication1

Partial Public NotInheritable Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Dim PrimaryColor As Color
    Dim Contrast, GammaValue, OffsetX, OffsetY, Radius, Weight, Bias As Single
    Dim RedChannel, GreenChannel, BlueChannel As Byte
    Private FrameBitmaps() As Bitmap
    Dim IsRunning As Boolean
    Dim Direction, Phase As Short
    Dim IsSmoothed, IsEnabledA, IsEnabledB, IsVisible, IsDirty As Boolean
    Dim _scaledValue As Short
    Dim ShowLabels, UseShadow As Boolean
    Dim Tilt, Zoom, Pan, Softness As Single
    Dim Total, Processed As Integer
    Dim Lift As Short
    Dim Quality As Byte
    Dim IsModified As Boolean
    Dim IsBusy As Boolean
    Dim IsSaved As Boolean
    Dim Pressure As Byte
    Dim panel As Short
    Dim ImageWidth, ImageHeight, ElapsedTotal, ElapsedTicks As Integer
    Dim SourceStream As System.IO.FileStream
    Dim Column, Row As Short
    Dim IsNewFile As Boolean
    Dim IsLocked As Boolean
    Dim MinX, MinY As Short
    Dim MaxX, MaxY As Short

    ''' <summary>
    ''' Runs on each FrameTimer tick. A compositing pass over the sprites runs only when the size
    ''' option is checked, the theme text differs from three decoded values and IsModified is set.
    ''' The tick then shows the next frame.
    ''' </summary>
    Private Sub AdvanceFrame(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameTimer.Tick
        Dim r3 As Rectangle
        Dim d1, d2 As BitmapData
        Dim h1(), h2() As Byte
        Dim pixFormat As PixelFormat
        Dim f As Integer
        Dim tamc, d3, d4, e1, e2, i As Integer
        Dim p1, p2 As IntPtr
        If SizeRadioButton.Checked Then
            If ThemeComboBox.Text <> SettingKeys.Decode("") AndAlso ThemeComboBox.Text <> SettingKeys.Decode("LHY") AndAlso ThemeComboBox.Text <> SettingKeys.Decode("HVQ[PHL") Then
                If IsModified = True Then
                    ' IsModified is cleared before the pass, so the pass runs once per
                    ' modification and not on every tick.
                    IsModified = False
                    BufferBitmapB = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                    OverlayBitmap = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                    ' _frameIndex is the form-level frame counter that the reset handlers set to
                    ' 1. It is reused as the loop variable, so it equals Cursor when the loop
                    ' ends, and the wrap step below sends it back to 1.
                    For _frameIndex = 1 To Cursor - 1
                        ' A new background is made for every frame and disposed at the end of the
                        ' same iteration. Its pixels, as they stand after LoadAndScaleImage, are
                        ' the base the sprite is copied onto.
                        BufferBitmapA = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
                        LoadAndScaleImage()
                        ' OverlayBitmap now refers to the sprite itself, so the bitmap created
                        ' before the loop is dropped on the first pass, and writing its locked
                        ' bits edits Sprites(_frameIndex) in place.
                        OverlayBitmap = Sprites(_frameIndex)
                        pixFormat = PixelFormat.Format24bppRgb
                        ' Both bitmaps are locked with the sprite's rectangle. LockBits throws if
                        ' that rectangle does not fit inside the background, which is
                        ' AnimationWidth by AnimationHeight, so no sprite may be larger than that.
                        r3 = New Rectangle(0, 0, OverlayBitmap.Width, OverlayBitmap.Height)
                        d1 = OverlayBitmap.LockBits(r3, ImageLockMode.ReadWrite, pixFormat)
                        d2 = BufferBitmapA.LockBits(r3, ImageLockMode.ReadWrite, pixFormat)
                        p1 = d1.Scan0
                        p2 = d2.Scan0
                        ' Buffer size is 3 bytes per pixel plus (width Mod 4) padding bytes per
                        ' row, which equals GDI+'s 4-byte row alignment for 24bpp. For width 10
                        ' and height 2: 60 + 2*2 = 64 bytes, two rows of 32.
                        tamc = (OverlayBitmap.Width * OverlayBitmap.Height * 3) + ((OverlayBitmap.Width Mod 4) * OverlayBitmap.Height)
                        h1 = New Byte(tamc - 1) {}
                        h2 = New Byte(tamc - 1) {}
                        Marshal.Copy(p1, h1, 0, tamc)
                        Marshal.Copy(p2, h2, 0, tamc)
                        ' e1 is the same padded row length (the stride), so i = e1 * d4 is the
                        ' first byte of row d4, and the inner loop walks that row three bytes per
                        ' pixel.
                        e1 = (OverlayBitmap.Width Mod 4) + OverlayBitmap.Width * 3
                        e2 = OverlayBitmap.Height - 1
                        For d4 = 0 To e2
                            i = e1 * d4
                            For d3 = 0 To e1 - 3 Step 3
                                f = d3 + i
                                ' A sprite pixel counts as drawn when any of its three channels is
                                ' nonzero. Pure black (0,0,0) acts as transparent and leaves the
                                ' background bytes in h2 untouched.
                                If h1(f + 0) > 0 Or h1(f + 1) > 0 Or h1(f + 2) > 0 Then
                                    h2(f + 0) = h1(f + 0)
                                    h2(f + 1) = h1(f + 1)
                                    h2(f + 2) = h1(f + 2)
                                End If
                            Next d3
                        Next d4
                        ' The merged bytes go back into the sprite's bits, not the background's,
                        ' so the sprite itself becomes the composite and the background can be
                        ' disposed.
                        Marshal.Copy(h2, 0, p1, tamc)
                        OverlayBitmap.UnlockBits(d1)
                        BufferBitmapA.UnlockBits(d2)
                        BufferBitmapA.Dispose()
                        Sprites(_frameIndex) = OverlayBitmap
                    Next _frameIndex
                    FrameTimer.Enabled = True
                End If
            End If
        End If

        ' Frames shown run from 1 to Cursor-2 and then wrap, so index 0 is never shown. With
        ' Cursor 6 the sequence is 1, 2, 3, 4, 1, while the compositing pass above covers 1 to 5.
        If _frameIndex < Cursor - 2 Then
            _frameIndex = _frameIndex + 1
        Else
            _frameIndex = 1
        End If
        MainPictureBox.Image = Sprites(_frameIndex)
    End Sub

    ''' <summary>
    ''' When IsRunning is set, PrimaryColor's components become the tint channels. Either way a
    ''' measuring pass is requested, but only while FrameTimer is stopped.
    ''' </summary>
    Private Sub ApplyTintColorOnChange(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsRunning = True Then
            RedChannel = PrimaryColor.R
            GreenChannel = PrimaryColor.G
            BlueChannel = PrimaryColor.B
        End If
        If Not FrameTimer.Enabled Then
            MonitorTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same steps as ApplyTintColorOnChange; a change to one of these three copies has to be made
    ''' in all of them.
    ''' </summary>
    Private Sub ApplyTintColorOnLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsRunning = True Then
            RedChannel = PrimaryColor.R
            GreenChannel = PrimaryColor.G
            BlueChannel = PrimaryColor.B
        End If
        If Not FrameTimer.Enabled Then
            MonitorTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Third identical copy of the tint-and-remeasure logic.
    ''' </summary>
    Private Sub ApplyTintColorOnPaint(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsRunning = True Then
            RedChannel = PrimaryColor.R
            GreenChannel = PrimaryColor.G
            BlueChannel = PrimaryColor.B
        End If
        If Not FrameTimer.Enabled Then
            MonitorTimer.Enabled = True
        End If
    End Sub

    Private Sub ShowIdleFrame(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Lift indexes FrameBitmaps directly, so it must be within the array's bounds. Stopping
        ' FrameTimer keeps the tick from replacing this frame.
        MainPictureBox.Image = FrameBitmaps(Lift)
        FrameTimer.Enabled = False
    End Sub

    Private Sub ConfigureSpeed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeedButton.Click
        ' The dialog's result is not checked; whatever font it holds afterwards is what
        ' MeasureText uses.
        HeadingFontDialog.ShowDialog()
        ' Convert.ToInt16 throws OverflowException once the product passes 32767; for example, a
        ' value of 1700 gives 34000.
        _scaledValue = Convert.ToInt16(HeightNumeric.Value * 20)
        MonitorTimer.Enabled = True
    End Sub

    Private Sub OnBlankClick(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnLeftMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        IsSmoothed = False
    End Sub

    Private Sub OnRightMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        IsEnabledA = False
    End Sub

    ''' <summary>
    ''' IsEnabledB gates the wrap logic in OnRotateTick, so after the button is released, value
    ''' changes only re-arm MonitorTimer.
    ''' </summary>
    Private Sub OnWheelMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles OpacityNumeric.MouseUp
        IsEnabledB = False
    End Sub

    Private Sub OnMiddleMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        IsVisible = False
    End Sub

    Private Sub OnXButtonMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        IsDirty = False
    End Sub

    ''' <summary>
    ''' While IsEnabledB is set, the value wraps around a circle: stepping up to 360 becomes 0 and
    ''' stepping down to -1 becomes 359, so Radius stays within 0 to 359. Setting Value raises
    ''' ValueChanged again, so the handler re-enters once with the wrapped value.
    ''' </summary>
    Private Sub OnRotateTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpacityNumeric.ValueChanged
        If IsEnabledB = True Then
            If OpacityNumeric.Value = 360 Then OpacityNumeric.Value = 0
            If OpacityNumeric.Value = -1 Then OpacityNumeric.Value = 359
            Radius = CSng(OpacityNumeric.Value)
            If Not FrameTimer.Enabled Then
                MonitorTimer.Enabled = True
            End If
        End If
        ' MonitorTimer is armed on every value change, whatever IsEnabledB holds.
        MonitorTimer.Enabled = True
    End Sub

    Private Sub ResumeIfIdle(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not FrameTimer.Enabled Then
            MonitorTimer.Enabled = True
        End If
    End Sub

    Private Sub OnFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    End Sub

    Private Sub OnFormClosingCleanup(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub

    ''' <summary>
    ''' Copies external layout values into the form's fields. Total and Processed are mirrored into
    ''' Zoom and Tilt, and gn sets both IsBusy and IsSaved. IsBusy True skips the load-time defaults
    ''' and every MeasureText pass, so it only affects those defaults if this runs before Load.
    ''' </summary>
    Public Sub SetLayoutParameters(ByVal px As Short, ByVal py As Short, ByVal pz As Short, ByVal por As Short, ByVal d As Short, ByVal dd As Short, ByVal deg As Byte, ByVal gn As Boolean)
        ImageWidth = px
        ImageHeight = py
        ElapsedTotal = pz
        ElapsedTicks = por
        Total = d : Zoom = Total
        Processed = dd : Tilt = Processed
        Pressure = deg
        IsBusy = gn
        IsSaved = gn
    End Sub

    ''' <summary>
    ''' Load handler. It centers the form, starts with a pure red tint (255, 0, 0), starts the
    ''' timers, derives picture-box scale and position from the saved size and, unless IsBusy is
    ''' set, seeds the numeric controls and offsets.
    ''' </summary>
    Private Sub InitializeAnimation(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        panel = Settings1.Default.panel
        RedChannel = 255
        GreenChannel = 0
        BlueChannel = 0
        StatusTimer.Enabled = True
        ProgressTimer.Enabled = True
        Dim w, v As Short
        Dim f, d As Integer
        If Settings1.Default.AnimationWidth < 16 And Settings1.Default.AnimationWidth > 0 Then
            Settings1.Default.AnimationWidth = Settings1.Default.AnimationWidth
        End If
        If Settings1.Default.AnimationHeight < 8 And Settings1.Default.AnimationHeight > 0 Then
            Settings1.Default.AnimationHeight = Settings1.Default.AnimationHeight
        End If
        MonitorTimer.Enabled = True
        PrimaryTimer.Enabled = True

        ' The / operator yields a Double, and storing it in a Short rounds half to even. Width 192
        ' gives 1.5, which becomes 2; width 320 gives 2.5, which becomes 2; width 64 gives 0.5,
        ' which becomes 0, and the next line turns that 0 into 1.
        Dim ytc As Short = Settings1.Default.AnimationWidth / 128
        StepTextBox.Text = ytc
        If StepTextBox.Text = 0 Then StepTextBox.Text = 1
        ' intias is the horizontal and intias1 the vertical display scale, both 2 by default.
        ' Within each colort branch the tests run smallest threshold first, so a later match
        ' overrides an earlier one. With colort 2 and majaz False, width 200 gets 4, width 300
        ' gets 2, and width 100 keeps 2.
        Dim intias As Short = 2
        Dim intias1 As Short = 2
        If Settings1.Default.colort = 0 Then
            If Settings1.Default.AnimationWidth > 256 Then
                intias = 2
                intias1 = 2
            End If
            If Settings1.Default.AnimationWidth > 512 Then
                intias = 1
                intias1 = 1
            End If
        End If
        If Settings1.Default.colort = 2 Then
            If Settings1.Default.majaz = True Then
                If Settings1.Default.AnimationWidth > 256 Then
                    intias = 2
                    intias1 = 2
                End If
                If Settings1.Default.AnimationWidth > 512 Then
                    intias = 1
                    intias1 = 1
                End If
            End If
            If Settings1.Default.majaz = False Then
                If Settings1.Default.AnimationWidth > 128 Then
                    intias = 4
                    intias1 = 4
                End If
                If Settings1.Default.AnimationWidth > 256 Then
                    intias = 2
                    intias1 = 2
                End If
            End If
        End If
        If Settings1.Default.colort = 3 Then
            ' This mode also halves both numeric controls. Each assignment raises its ValueChanged
            ' handler, which updates Weight or Bias and arms MonitorTimer.
            StretchNumeric.Value = StretchNumeric.Value / 2
            WidthNumeric.Value = WidthNumeric.Value / 2
            If Settings1.Default.AnimationWidth > 10 Then
                intias = 2
                intias1 = 1
            Else
                intias = 3
                intias1 = 2
            End If
        End If

        MinY = (131 - Settings1.Default.AnimationHeight / intias1)
        MainPictureBox.Height = (Settings1.Default.AnimationHeight * intias1)
        ' Centers the box vertically about y = 141 at its scaled height: height 40 with intias1 4
        ' gives 141 - 20*4 = 61 and a box 160 tall.
        MaxY = 141 - Settings1.Default.AnimationHeight / 2 * intias1
        MainPictureBox.Location = New Point(MaxX, MaxY)

        MinX = (730 - Settings1.Default.AnimationWidth / intias)
        MainPictureBox.Width = Settings1.Default.AnimationWidth * intias
        ' Centers the box horizontally about x = 518 at its scaled width: width 200 with intias 4
        ' gives 518 - 100*4 = 118 and a box 800 wide. The location is set again here so that it
        ' uses this MaxX.
        MaxX = (518 - Settings1.Default.AnimationWidth / 2 * intias)
        MainPictureBox.Location = New Point(MaxX, MaxY)
        ' Defaults run only when no caller has set IsBusy. The numerics get the smaller of a
        ' width-based and a height-based size, and Contrast and OffsetY follow from it.
        If IsBusy = False Then
            UseShadow = True
            ShowLabels = True
            Tilt = -3
            Zoom = 0
            Pan = 10
            Softness = 6
            w = Settings1.Default.AnimationWidth
            v = Settings1.Default.AnimationHeight
            ' Integer division. For w 200: 25 + 22 = 47; for v 40: 5 + 4 + 8 = 17. Sizes too small
            ' to exceed 1, such as w 8, leave f or d at 0, so the step below is skipped and the
            ' controls keep their current values.
            If (w \ 8 + w \ 9) > 1 Then
                f = w \ 8 + w \ 9
                StretchNumeric.Value = f
            End If
            If (v \ 8 + v \ 9 + v \ 5) > 1 Then
                d = v \ 8 + v \ 9 + v \ 5
                WidthNumeric.Value = d
            End If
            If (w \ 8 + w \ 9) > 1 Then
                f = w \ 8 + w \ 9
            End If
            If (v \ 8 + v \ 9 + v \ 5) > 1 Then
                d = v \ 8 + v \ 9 + v \ 5
            End If
            ' Both controls take min(f, d), which is 17 in the example above. Assigning a value
            ' outside a NumericUpDown's Minimum and Maximum throws ArgumentOutOfRangeException.
            If d >= 1 AndAlso f >= 1 Then
                If d > f Then
                    StretchNumeric.Value = f
                    WidthNumeric.Value = f
                Else
                    StretchNumeric.Value = d
                    WidthNumeric.Value = d
                End If
            End If
            ' With width 200 and the value 17: Contrast = 100 - 34 = 66 and OffsetY = -(40 / 20) =
            ' -2, mirrored into Zoom and Tilt.
            Contrast = (Settings1.Default.AnimationWidth / 2) - (StretchNumeric.Value * 2)
            Zoom = Contrast
            OffsetY = -(Settings1.Default.AnimationHeight / 20)
            Tilt = OffsetY
        End If
    End Sub

    Private Sub OnPositionXChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Resets the horizontal offset to the drag total and clears ShowLabels, which the load
        ' defaults had set.
        Contrast = Total
        ShowLabels = False
    End Sub

    Private Sub OnPositionYChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Resets the vertical offset to the drag total and clears UseShadow.
        OffsetY = Processed
        UseShadow = False
    End Sub

    Private Sub OnScaleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StretchNumeric.ValueChanged
        ' Weight mirrors the control; the measuring pass then recomputes placement with the new
        ' value.
        Weight = CSng(StretchNumeric.Value)
        MonitorTimer.Enabled = True
    End Sub

    Private Sub OnSpacingChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WidthNumeric.ValueChanged
        Bias = CSng(WidthNumeric.Value)
        MonitorTimer.Enabled = True
    End Sub

    Private Sub OnBlankChange(ByVal sender As System.Object, ByVal e As EventArgs)
    End Sub

    Private Sub OnDisplayModeClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EffectSelector.SelectedIndexChanged
        ' Quality 1 also replaces the status text, and both measuring and animation are then
        ' restarted.
        If Quality = 1 Then
            StatusLabel.Text = SettingKeys.Decode("")
        End If
        MonitorTimer.Enabled = True
        AnimationTimer.Enabled = True
    End Sub

    Private Sub OnTextCleared(ByVal sender As System.Object, ByVal e As EventArgs)
        InputTextBox.Text = SettingKeys.Decode("")
        MonitorTimer.Enabled = True
        If Quality = 1 Then
            StatusLabel.Text = SettingKeys.Decode("")
        End If
    End Sub

    ''' <summary>
    ''' MonitorTimer acts as a one-shot: the tick measures, stores placement values, switches itself
    ''' off and starts AnimationTimer. While IsBusy is set, it keeps ticking without doing anything.
    ''' </summary>
    Private Sub MeasureText(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonitorTimer.Tick
        If Not IsBusy Then
            Dim tols As Size = TextRenderer.MeasureText(MessageTextBox.Text, HeadingFontDialog.Font)
            ' Worked example with text 70 px wide and a stretch of 17: -(63 * 17) / 6.8 = -157.5,
            ' which the Integer assignment rounds to even, giving -158. With text 20 px tall and a
            ' width of 17, the next measure gives 340 / 7 = 48.57, stored as 49.
            ImageHeight = -(((tols.Width() - 7) * 1) * StretchNumeric.Value) / 6.8
            ImageWidth = Settings1.Default.AnimationWidth
            ElapsedTicks = -(Settings1.Default.AnimationHeight)
            ElapsedTotal = (tols.Height() * WidthNumeric.Value) / 7
            GammaValue = tols.Width() / 2
            OffsetX = CSng(tols.Height)
            MonitorTimer.Enabled = False
            AnimationTimer.Enabled = True
        End If
    End Sub

    Private Sub ShowFrameInfo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameInfoButton.Click
        ' Shows the saved height first and the width second, joined by decoded labels.
        MessageBox.Show(SettingKeys.Decode("rP[ZS" & ChrW(5)) & Settings1.Default.AnimationHeight & SettingKeys.Decode(ChrW(31) & ChrW(21)) & Settings1.Default.AnimationWidth, SettingKeys.Decode(""), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub BrowseImage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportButton.Click
        Try
            SourceFileDialog.Filter = SettingKeys.Decode("LHY" & ChrW(31) & "YVSZLC" & ChrW(21) & ChrW(17) & "LHY")
        Catch ex As ArgumentException
            ' The hidden filter is no filter string here: the dialog then lists every file.
        End Try
        If SourceFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The chosen path is stored in the setting before the import form is shown modally.
            ' Cancelling the file dialog leaves both the setting and the form untouched.
            Settings1.Default.FileName = SourceFileDialog.FileName
            DialogHost.Forms.ImportForm.ShowDialog()
        End If
    End Sub

    Private Sub BrowseImageAgain(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Same steps as BrowseImage; both copies have to change together.
            SourceFileDialog.Filter = SettingKeys.Decode("LHY" & ChrW(31) & "YVSZLC" & ChrW(21) & ChrW(17) & "LHY")
        Catch ex As ArgumentException
            ' The hidden filter is no filter string here: the dialog then lists every file.
        End Try
        If SourceFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Settings1.Default.FileName = SourceFileDialog.FileName
            DialogHost.Forms.ImportForm.ShowDialog()
        End If
    End Sub

    Private Sub OnPanelMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The animation is resumed only when neither DebounceTimer nor ReloadTimer is running.
        If Not DebounceTimer.Enabled Then
            If Not ReloadTimer.Enabled Then
                FrameTimer.Enabled = True
            End If
        End If
    End Sub

    Private Sub OnBlankPanelClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnPanelMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Same guard as OnPanelMouseUp.
        If Not DebounceTimer.Enabled Then
            If Not ReloadTimer.Enabled Then
                FrameTimer.Enabled = True
            End If
        End If
    End Sub

    Private Sub ClearText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        StatusLabel.Text = SettingKeys.Decode("")
    End Sub

    Private Sub OnBlankLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnRedrawRequested(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeightNumeric.ValueChanged
        MonitorTimer.Enabled = True
    End Sub

    Private Sub OnDragEnd(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPictureBox.MouseUp
        ' Ends a drag, so later mouse moves stop nudging the offsets. The value is rescaled under
        ' the same Int16 limit as ConfigureSpeed, and placement is recomputed.
        IsNewFile = False
        IsLocked = False
        _scaledValue = Convert.ToInt16(HeightNumeric.Value * 20)
        MonitorTimer.Enabled = True
    End Sub

    Private Sub OnDragStart(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPictureBox.MouseDown
        IsNewFile = True
        IsLocked = True
        InputTextBox.Text = SettingKeys.Decode("")
        ModeMenuItem1.Checked = False
        ModeMenuItem2.Checked = False
        ModeMenuItem3.Checked = False
        ModeMenuItem4.Checked = False
        ' Positions are kept at half resolution (e.X \ 2), so drag movement is counted in 2-pixel
        ' steps from this starting point.
        Direction = e.X \ 2
        Phase = e.Y \ 2
        Column = Direction
        Row = Phase
        FrameTimer.Enabled = True
    End Sub

    Private Sub OnDragMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPictureBox.MouseMove
        If IsNewFile = True Then
            ' While dragging, FrameTimer ticks as fast as it can; any move with no drag active
            ' puts it back to 20 ms.
            FrameTimer.Interval = 1
            If Not DebounceTimer.Enabled Then
                ' Each qualifying move changes Total by exactly 1, whatever the distance. With
                ' Column at 50 and e.X at 107, 53 > 50 gives Total + 1 and Column becomes 53.
                If e.X \ 2 - Column > 0 Then
                    Total = Total + 1
                    Column = e.X \ 2
                    Contrast = Total
                    Zoom = Total
                End If
                If e.X \ 2 - Column < 0 Then
                    Total = Total - 1
                    Column = e.X \ 2
                    Contrast = Total
                    Zoom = Total
                End If

                ' Moving up (smaller Y) increases Processed and moving down decreases it, so the
                ' vertical offset follows screen direction inverted.
                If e.Y \ 2 - Row < 0 Then
                    Processed = Processed + 1
                    Row = e.Y \ 2
                    OffsetY = Processed
                    Tilt = Processed
                End If
                If e.Y \ 2 - Row > 0 Then
                    Processed = Processed - 1
                    Row = e.Y \ 2
                    OffsetY = Processed
                    Tilt = Processed
                End If
            End If
        End If
        If IsNewFile = True Then
            Dim w As String = MessageTextBox.Text
            Dim f As Font = HeadingFontDialog.Font
            Dim s As Size = TextRenderer.MeasureText(w, f)
            ' The drag path uses its own formulas rather than MeasureText's. With text 70 px wide
            ' and a stretch of 17: -(70*17/7 + 17) = -187.
            ImageHeight = -(((s.Width() * StretchNumeric.Value) / 7) + StretchNumeric.Value)
            ImageWidth = Settings1.Default.AnimationWidth
            ElapsedTicks = -((s.Height() * WidthNumeric.Value) / 10 + (Settings1.Default.AnimationHeight * 8))
            ElapsedTotal = (s.Height() * WidthNumeric.Value) / 5 + WidthNumeric.Value
            GammaValue = s.Width() / 2
            OffsetX = CSng(s.Height)
            ' Renders at once from frame 1 instead of waiting for MonitorTimer.
            IsReady = True
            _frameIndex = 1
            Animate()
        Else
            FrameTimer.Interval = 20
        End If
    End Sub

    Private Sub OnBlankTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainPictureBox.Click
    End Sub

    Private Sub OnBlankResize(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnBlankPaint(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnBlankEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnBlankLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputPanel.Enter
    End Sub

    Private Sub OnBlankValidated(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnToolItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
    End Sub

    Private Sub OnMouseActivate(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InputPanel.MouseMove
        ' Unlike the panel's mouse-up and leave handlers, this one restarts FrameTimer without
        ' checking the other timers.
        FrameTimer.Enabled = True
    End Sub

    Private Sub OnBlankActivate(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ShowPanelDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Applies whatever font the dialog holds afterwards, without checking its result, and
        ' remeasures.
        HeadingFontDialog.ShowDialog()
        MonitorTimer.Enabled = True
    End Sub

    Private Sub ResetAnimationOnMouse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Restarts the animation from frame 1, marked ready.
        IsReady = True
        _frameIndex = 1
        Animate()
    End Sub

    Private Sub ClearLabelText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Replaces the input text with a decoded value and remeasures.
        InputTextBox.Text = SettingKeys.Decode("")
        MonitorTimer.Enabled = True
    End Sub

    Private Sub OnRedrawRequest(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MessageTextBox.TextChanged
        MonitorTimer.Enabled = True
    End Sub

    Private Sub ResetAnimation(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GradientCheckBox.CheckedChanged, HatchCheckBox.CheckedChanged, VerticalSwayCheckBox.CheckedChanged, HorizontalSwayCheckBox.CheckedChanged, PersianDigitsCheckBox.CheckedChanged, patternsnone.CheckedChanged, pattern3.CheckedChanged, SizeRadioButton.CheckedChanged, PassesNumericUpDown.ValueChanged, ThemeComboBox.SelectedIndexChanged, LanguageComboBox.SelectedIndexChanged
        ' A single reset shared by all the listed option controls: any change of theme, language,
        ' pattern, sway, digits or passes restarts rendering from frame 1.
        IsReady = True
        _frameIndex = 1
        Animate()
    End Sub

    Private Sub ResetAnimationAgain(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Same reset as ResetAnimation.
        IsReady = True
        _frameIndex = 1
        Animate()
    End Sub

    Private Sub ResetAnimationOnLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsReady = True
        _frameIndex = 1
        Animate()
    End Sub

    Private Sub ResetAnimationOnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsReady = True
        _frameIndex = 1
        Animate()
    End Sub
End Class
