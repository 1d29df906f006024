' Builds a 192x24 colour strip chosen by the saved colort setting (modes 0 to 3), shows it in four
' picture boxes, and turns a mouse press on three of them into a colour pick by reading the pixel
' under the cursor. The pick handlers and the dialog-button handlers store the choice in a colour
' dialog, in the RedChannel/GreenChannel/BlueChannel fields or in SecondaryColor, then enable
' MonitorTimer. InitializePalette and UpdateSrgbOption each switch off the timer that fired them,
' so each runs once per enabling. ApplySelectedMode copies the EffectSelector choice and the
' numeric controls into shared fields, then sets IsReady, resets _frameIndex to 1 and calls
' Animate; the RestartAfterChange handlers repeat only that final step.
Imports System.Drawing.Imaging

Partial Public NotInheritable Class MainForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by PickSecondColor, ChooseSecondColor and ApplySelectedMode (from BorderColorDialog);
    ''' InitializePalette resets it to black.
    ''' </summary>
    Dim SecondaryColor As Color
    ''' <summary>
    ''' ApplySelectedMode sets this to 0.1 for several effects, or to a tenth of the larger of
    ''' WidthNumeric and StretchNumeric.
    ''' </summary>
    Dim Angle As Single
    ''' <summary>
    ''' Holds only 0 or -40. ApplySelectedMode picks the value from the pattern radio buttons or the
    ''' selected effect.
    ''' </summary>
    Dim SizeX As Short
    Dim IsLooping As Boolean
    Dim ShowGrid As Boolean
    Dim UseOutline, Invert As Boolean
    Dim Layer, Frame As Short
    Dim IsBlended, IsTiled As Boolean
    Dim Alpha As Byte
    Dim IsMirrored As Boolean
    Dim IsNegative As Boolean
    ''' <summary>
    ''' Byte range 0 to 255. It is written only by SetSpeedFromText, after a successful CByte
    ''' conversion.
    ''' </summary>
    Dim speed As Byte
    Dim IsAnimated As Boolean
    ''' <summary>
    ''' Runs on a StatusTimer tick. It disables that timer partway through, so the strip is built
    ''' once per enabling; every branch below keys off Settings1.Default.colort. If colort is
    ''' outside 0 to 3, no block runs and the picture boxes keep their previous images.
    ''' </summary>
    Private Sub InitializePalette(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusTimer.Tick
        Dim x, y As Short
        Dim renk As Color
        Dim im1, im2 As Bitmap
        ' Seeds the first colour and its three channel fields from the saved color1, so a pick
        ' made before any dialog is opened starts from the saved value.
        ShadowColorDialog.Color = WindowsApplication1.Settings1.Default.color1
        RedChannel = WindowsApplication1.Settings1.Default.color1.R
        GreenChannel = WindowsApplication1.Settings1.Default.color1.G
        BlueChannel = WindowsApplication1.Settings1.Default.color1.B
        BorderColorDialog.Color = Color.Black
        ForegroundColorDialog.Color = WindowsApplication1.Settings1.Default.color1
        HighlightColorDialog.Color = WindowsApplication1.Settings1.Default.color1
        HighlightColorDialog.Color = Color.Black
        SecondaryColor = Color.Black
        StatusTimer.Enabled = False
        ' The width of 192 matches the ramp loops, which write column x-64 for x from 64 to 255.
        im1 = New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        im2 = New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        If WindowsApplication1.Settings1.Default.colort = 0 Then
            If WindowsApplication1.Settings1.Default.UseSrgb = False Then
                If WindowsApplication1.Settings1.Default.ShowHints = True Then ''derece
                    ' Red ramp. Column c gets red c+64, so column 0 is (64,0,0) and column 191 is
                    ' (255,0,0); the strip never reaches black.
                    For y = 0 To 23
                        For x = 64 To 255
                            renk = Color.FromArgb(x, 0, 0)
                            im1.SetPixel(x - 64, y, renk)
                        Next
                    Next
                    ' The three colour buttons are usable only while a ramp is shown, because
                    ' picking from the ramp is the point of this mode.
                    CancelButton.Enabled = True : CancelButton.Enabled = True : SaveButton.Enabled = True : ApplyButton.Enabled = True
                Else
                    ' Only columns 96 to 191 are painted with color1; columns 0 to 95 keep
                    ' whatever the new bitmap held when it was created.
                    For y = 0 To 23
                        For x = 96 To 191
                            im1.SetPixel(x, y, WindowsApplication1.Settings1.Default.color1)
                        Next
                    Next
                    Timer1.Enabled = True : CancelButton.Enabled = False : SaveButton.Enabled = False : ApplyButton.Enabled = False
                End If
            Else
                ' With UseSrgb on, the first colour is forced to white, both in the dialog and in
                ' the channel fields, and the ramp below is grey (x,x,x) instead of red.
                RedChannel = &HFF : GreenChannel = &HFF : BlueChannel = &HFF
                ShadowColorDialog.Color = Color.White
                If WindowsApplication1.Settings1.Default.ShowHints = True Then ''derece
                    For y = 0 To 23
                        For x = 64 To 255
                            renk = Color.FromArgb(x, x, x)
                            im1.SetPixel(x - 64, y, renk)
                        Next
                    Next
                    CancelButton.Enabled = True : CancelButton.Enabled = True : SaveButton.Enabled = True : ApplyButton.Enabled = True
                Else
                    For y = 0 To 23
                        For x = 96 To 191
                            im1.SetPixel(x, y, Color.White)
                        Next
                    Next
                    Timer1.Enabled = True : CancelButton.Enabled = False : SaveButton.Enabled = False : ApplyButton.Enabled = False
                End If
            End If
            ' All four boxes get the same Bitmap object, so the pick handlers for each box read
            ' identical pixels.
            PictureBox8.Image = im1
            BannerPictureBox.Image = im1
            IconPictureBox.Image = im1
            LogoPictureBox.Image = im1
        End If

        If WindowsApplication1.Settings1.Default.colort = 1 Then
            Dim c1, c2, c4 As Color
            c1 = Color.Black
            c2 = WindowsApplication1.Settings1.Default.color1
            c4 = WindowsApplication1.Settings1.Default.color2
            Dim r1, g1, b1, r2, g2, b2, r3, g3, b3 As Short
            r1 = WindowsApplication1.Settings1.Default.color1.R : g1 = WindowsApplication1.Settings1.Default.color1.G : b1 = WindowsApplication1.Settings1.Default.color1.B
            r2 = WindowsApplication1.Settings1.Default.color2.R : g2 = WindowsApplication1.Settings1.Default.color2.G : b2 = WindowsApplication1.Settings1.Default.color2.B
            ' The channels are Short, so the sum can reach 510 without overflowing a byte. It is
            ' then clamped: for example, (200,100,0) + (100,50,10) gives (300,150,10), which
            ' becomes (255,150,10).
            r3 = r1 + r2 : g3 = g1 + g2 : b3 = b1 + b2
            If r3 > 255 Then r3 = 255
            If g3 > 255 Then g3 = 255
            If b3 > 255 Then b3 = 255
            Dim c3 As Color = Color.FromArgb(r3, g3, b3)
            ' Top 12 rows show the red ramp and bottom 12 rows the green ramp, each using the same
            ' x-64 column mapping.
            If WindowsApplication1.Settings1.Default.ShowHints = True Then ''derece
                For y = 0 To 11
                    For x = 64 To 255
                        renk = Color.FromArgb(x, 0, 0)
                        im1.SetPixel(x - 64, y, renk)
                    Next
                Next
                MainPictureBox.Image = im1
                For y = 12 To 23
                    For x = 64 To 255
                        renk = Color.FromArgb(0, x, 0)
                        im1.SetPixel(x - 64, y, renk)
                    Next
                Next
                ' BannerPictureBox is reassigned to im1 after this branch, so im2 does not stay on
                ' screen.
                BannerPictureBox.Image = im2
                Timer1.Enabled = True : CancelButton.Enabled = True : SaveButton.Enabled = True : ApplyButton.Enabled = True
            Else
                ' Four 48-pixel swatches: black, color1, color2, and the clamped sum c3 from
                ' above.
                For y = 0 To 23
                    For x = 0 To 47
                        im1.SetPixel(x, y, c1)
                    Next
                Next
                For y = 0 To 23
                    For x = 48 To 95
                        im1.SetPixel(x, y, c2)
                    Next
                Next
                For y = 0 To 23
                    For x = 96 To 143
                        im1.SetPixel(x, y, c4)
                    Next
                Next
                For y = 0 To 23
                    For x = 144 To 191
                        im1.SetPixel(x, y, c3)
                    Next
                Next
                Timer1.Enabled = False : CancelButton.Enabled = False : SaveButton.Enabled = False : ApplyButton.Enabled = False
            End If
            PictureBox8.Image = im1
            BannerPictureBox.Image = im1
            IconPictureBox.Image = im1
            LogoPictureBox.Image = im1
        End If

        If WindowsApplication1.Settings1.Default.colort = 2 Then
            ' In the swatch layout, eight 24-pixel swatches run from column 0. ck is never
            ' assigned, so columns 0 to 23 get the default Color value; the rest are red, lime,
            ' blue, yellow, magenta, cyan and white.
            Dim ck, cr, cl, cm, cn, co, cp, cq As Color
            cr = Color.Red
            cl = Color.Lime
            cm = Color.Blue
            cn = Color.Yellow
            co = Color.Magenta
            cp = Color.Cyan
            cq = Color.White

            If WindowsApplication1.Settings1.Default.ShowHints = True Then
                ' Three 8-row bands of red, green and blue ramps, each from 64 to 255 across
                ' columns 0 to 191.
                For y = 0 To 7
                    For x = 64 To 255
                        renk = Color.FromArgb(x, 0, 0)
                        im1.SetPixel(x - 64, y, renk)
                    Next
                Next
                MainPictureBox.Image = im1
                For y = 8 To 15
                    For x = 64 To 255
                        renk = Color.FromArgb(0, x, 0)
                        im1.SetPixel(x - 64, y, renk)
                    Next
                Next
                BannerPictureBox.Image = im2
                For y = 16 To 23
                    For x = 64 To 255
                        renk = Color.FromArgb(0, 0, x)
                        im1.SetPixel(x - 64, y, renk)
                    Next
                Next
                PictureBox8.Image = im1
                BannerPictureBox.Image = im1
                IconPictureBox.Image = im1
                LogoPictureBox.Image = im1
                Timer1.Enabled = True : CancelButton.Enabled = True : SaveButton.Enabled = True : ApplyButton.Enabled = True
            Else
                For y = 0 To 23
                    For x = 0 To 23
                        im1.SetPixel(x, y, ck)
                    Next
                Next
                For y = 0 To 23
                    For x = 24 To 47
                        im1.SetPixel(x, y, cr)
                    Next
                Next
                For y = 0 To 23
                    For x = 48 To 71
                        im1.SetPixel(x, y, cl)
                    Next
                Next
                For y = 0 To 23
                    For x = 72 To 95
                        im1.SetPixel(x, y, cm)
                    Next
                Next
                For y = 0 To 23
                    For x = 96 To 119
                        im1.SetPixel(x, y, cn)
                    Next
                Next
                For y = 0 To 23
                    For x = 120 To 143
                        im1.SetPixel(x, y, co)
                    Next
                Next
                For y = 0 To 23
                    For x = 144 To 167
                        im1.SetPixel(x, y, cp)
                    Next
                Next
                For y = 0 To 23
                    For x = 168 To 191
                        im1.SetPixel(x, y, cq)
                    Next
                Next
                Timer1.Enabled = False : CancelButton.Enabled = False : SaveButton.Enabled = False : ApplyButton.Enabled = False
            End If
            PictureBox8.Image = im1
            BannerPictureBox.Image = im1
            IconPictureBox.Image = im1
            LogoPictureBox.Image = im1
        End If

        ' Mode 3 always draws the three-band ramp and enables the buttons, whatever ShowHints is
        ' set to.
        If WindowsApplication1.Settings1.Default.colort = 3 Then
            For y = 0 To 7
                For x = 64 To 255
                    renk = Color.FromArgb(x, 0, 0)
                    im1.SetPixel(x - 64, y, renk)
                Next
            Next
            MainPictureBox.Image = im1
            For y = 8 To 15
                For x = 64 To 255
                    renk = Color.FromArgb(0, x, 0)
                    im1.SetPixel(x - 64, y, renk)
                Next
            Next
            BannerPictureBox.Image = im2
            For y = 16 To 23
                For x = 64 To 255
                    renk = Color.FromArgb(0, 0, x)
                    im1.SetPixel(x - 64, y, renk)
                Next
            Next
            PictureBox8.Image = im1
            BannerPictureBox.Image = im1
            IconPictureBox.Image = im1
            LogoPictureBox.Image = im1
            Timer1.Enabled = True : CancelButton.Enabled = True : SaveButton.Enabled = True : ApplyButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The click position is read as a bitmap coordinate. This matches the pixel under the cursor
    ''' only if the image is drawn unscaled at the box origin. Bitmap.GetPixel throws
    ''' ArgumentOutOfRangeException for a point outside 192x24.
    ''' </summary>
    Private Sub PickFirstColor(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BannerPictureBox.MouseDown

        Dim im1 As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        ' This replaces the bitmap allocated on the line above, so the pixel read always comes
        ' from whatever image the box currently shows.
        im1 = BannerPictureBox.Image
        Dim renk As Color
        renk = im1.GetPixel(e.X, e.Y)
        ShadowColorDialog.Color = renk
        ' Keeps the channel fields in step with ShadowColorDialog.Color, as InitializePalette and
        ' ChooseFirstColor also do.
        RedChannel = renk.R : GreenChannel = renk.G : BlueChannel = renk.B
        MonitorTimer.Enabled = True
    End Sub
    Private Sub PickSecondColor(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles IconPictureBox.MouseDown


        Dim im1 As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        im1 = IconPictureBox.Image
        Dim renk As Color
        renk = im1.GetPixel(e.X, e.Y)
        ' Stored in both places, so ApplySelectedMode, which rereads BorderColorDialog.Color, sees
        ' the same colour.
        SecondaryColor = renk
        BorderColorDialog.Color = renk
        MonitorTimer.Enabled = True
    End Sub
    Private Sub PickThirdColor(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LogoPictureBox.MouseDown

        Dim im1 As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        im1 = LogoPictureBox.Image

        Dim renk As Color
        renk = im1.GetPixel(e.X, e.Y)
        ' The third colour lives only in HighlightColorDialog.Color; no field mirrors it.
        HighlightColorDialog.Color = renk
        MonitorTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' Left empty; picking happens on MouseDown, which supplies the click coordinates.
    ''' </summary>
    Private Sub OnUnusedEventA(ByVal sender As Object, ByVal e As System.EventArgs) Handles BannerPictureBox.Click

    End Sub
    Private Sub OnUnusedEventB(ByVal sender As Object, ByVal e As System.EventArgs) Handles IconPictureBox.Click

    End Sub
    Private Sub OnUnusedEventC(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogoPictureBox.Click

    End Sub
    ''' <summary>
    ''' The ShowDialog result is not checked. If the dialog is cancelled, its Color keeps the
    ''' previous value and the channels are simply reloaded from it.
    ''' </summary>
    Private Sub ChooseFirstColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ShadowColorDialog.ShowDialog()
        RedChannel = ShadowColorDialog.Color.R : GreenChannel = ShadowColorDialog.Color.G : BlueChannel = ShadowColorDialog.Color.B
        MonitorTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' As with the first colour, a cancelled dialog leaves SecondaryColor equal to the dialog's
    ''' existing colour.
    ''' </summary>
    Private Sub ChooseSecondColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        BorderColorDialog.ShowDialog()
        SecondaryColor = BorderColorDialog.Color
        MonitorTimer.Enabled = True
    End Sub
    Private Sub ChooseThirdColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        HighlightColorDialog.ShowDialog()
        MonitorTimer.Enabled = True
    End Sub
    Private Sub OnUnusedEventD(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached elsewhere; it follows the same
    ''' show-then-notify pattern for ForegroundColorDialog.
    ''' </summary>
    Private Sub ChooseFourthColor(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ForegroundColorDialog.ShowDialog()
        MonitorTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' The sRGB checkbox is shown only in mode 0, the one mode where InitializePalette reads
    ''' UseSrgb. The handler then disables PrimaryTimer, so it runs once per enabling.
    ''' </summary>
    Private Sub UpdateSrgbOption(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrimaryTimer.Tick
        If WindowsApplication1.Settings1.Default.colort = 0 Then
            CheckBox27.Visible = True
            CheckBox27.Checked = WindowsApplication1.Settings1.Default.UseSrgb
        Else
            CheckBox27.Visible = False
        End If
        PrimaryTimer.Enabled = False
    End Sub
    Private Sub OnUnusedEventE(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub OnUnusedEventF(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub SetSpeedFromText(ByVal sender As Object, ByVal e As System.EventArgs) Handles StepTextBox.TextChanged
        Try
            ' CByte throws on non-numeric text or on values outside 0 to 255 (for example "300" or
            ' "-1"). It rounds fractions, so "12.7" becomes 13.
            speed = CByte(StepTextBox.Text)
        Catch ex As Exception
            ' On a failed conversion, speed keeps its old value and MonitorTimer is not enabled,
            ' so invalid text triggers nothing.
            Exit Sub
        End Try
        MonitorTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' One-shot on AnimationTimer: the timer is disabled at once, and the interval is set to 100 ms
    ''' for its next enabling. Defaults come first; then every If is tested on its own, so an
    ''' override for the selected effect replaces the defaults set before it.
    ''' </summary>
    Private Sub ApplySelectedMode(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnimationTimer.Tick
        AnimationTimer.Interval = 100
        AnimationTimer.Enabled = False
        IsNegative = True : IsAnimated = False
        If EffectSelector.Text = SettingKeys.Decode("w4vzsMOwy74=1") Then OffsetY = ElapsedTotal : Contrast = Zoom
        Quality = 1
        If patternsnone.Checked Then SizeX = 0
        If pattern3.Checked Then SizeX = -40
        ' _scaledValue is HeightNumeric times 20, so 2.5 gives 50. Convert.ToInt16 rounds and
        ' throws OverflowException above 32767, which is a height above 1638.35.
        _scaledValue = Convert.ToInt16(HeightNumeric.Value * 20) : Contrast = Zoom : Total = CInt(Zoom) : OffsetY = Tilt : Processed = CInt(Tilt)
        Bias = WidthNumeric.Value : Weight = StretchNumeric.Value
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("67PDv9DivwS1") Then OffsetY = Tilt : Contrast = ImageHeight : ShowLabels = True : Total = CInt(Contrast)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6gWCv87Hvwm1") Then OffsetY = Tilt : Contrast = ImageWidth : ShowLabels = True : Total = CInt(Contrast)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6wODv5bDv87Giw0Hyw==1") Then Contrast = Zoom : OffsetY = ElapsedTotal : UseShadow = True : Processed = CInt(OffsetY)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6wODv5bDvyixhwbCw4==1") Then Contrast = Zoom : OffsetY = ElapsedTicks : UseShadow = True : Processed = CInt(OffsetY)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("7Ev80Ev5P9vwS1") Then Contrast = ImageHeight : OffsetY = Tilt : Total = CInt(Contrast)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("7Ev80Ev5P9vwm1") Then Contrast = ImageWidth : OffsetY = Tilt : Total = CInt(Contrast)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6wODv5bDv5P9vwixhg==1") Then OffsetY = ElapsedTotal : Contrast = Zoom : Processed = CInt(OffsetY)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6wODv5bDv5P9vyixhg==1") Then OffsetY = ElapsedTicks : Contrast = Zoom : Processed = CInt(OffsetY)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("7Ev80EvyBowAwC5078tYPRD4FwA1") Then Contrast = Zoom : OffsetY = Tilt : Processed = CInt(OffsetY) : Total = CInt(Contrast)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("7Ev80EvyBowGj5017klwA2079WS1") Then Contrast = Zoom : OffsetY = Tilt : Processed = CInt(OffsetY) : Total = CInt(Contrast)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6wODv5bDv5MAwC5078tYPRD4FwA2079WixhA==1") Then OffsetY = Tilt : Contrast = Zoom : Processed = CInt(OffsetY) : Total = CInt(Contrast)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6wODv5bDv5MAwC5078tYPRD4FwA2079Wixhw==1") Then OffsetY = Tilt : Contrast = Zoom : Processed = CInt(OffsetY) : Total = CInt(Contrast)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("oAwLCgyBhgAAAA==1") Then Radius = 0 : OpacityNumeric.Value = 0
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("pw+DxA==2078VYg1") Then Weight = 0.1 : Angle = 0.1 : Bias = WidthNumeric.Value : Invert = True : IsLooping = False : _scaledValue = Convert.ToInt16(HeightNumeric.Value * 20)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("oiDD4OTyxA==1") Then Bias = 0.1 : Angle = 0.1 : Weight = StretchNumeric.Value : UseOutline = True : IsLooping = False : _scaledValue = Convert.ToInt16(HeightNumeric.Value * 20)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6wODv5bDvxcOOIOAeHz3vzmMWw==1") Then Angle = 0.1 : Bias = 0.1 : Weight = 0.1 : UseOutline = True : Invert = True : _scaledValue = Convert.ToInt16(HeightNumeric.Value * 20)
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("oTC0wCUKzRA==1") Then
            ' The larger of the two numerics, divided by 10, becomes Angle. For example, width 30
            ' and stretch 45 give Angle 4.5.
            If WidthNumeric.Value > StretchNumeric.Value Then Angle = WidthNumeric.Value / 10 Else Angle = StretchNumeric.Value / 10
            Bias = WidthNumeric.Value : Weight = StretchNumeric.Value : _scaledValue = Convert.ToInt16(HeightNumeric.Value * 20)
        End If
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6wODv5bDvxcOOIOAeHz3vzmMWw==2041vzmMOEgRQzDjA1") Then Angle = 0.1 : Bias = 0.1 : Weight = 0.1 : UseOutline = True : ShowGrid = False
        ' An empty selection forces SizeX to -40, overriding whatever the radio buttons chose on
        ' the lines above.
        If Me.EffectSelector.SelectedItem = "" Then SizeX = -40
        If Me.EffectSelector.SelectedItem = SettingKeys.Decode("6wODv5XDvcO9w47Ev8OK") Then SizeX = 0
        ' Reloads PrimaryColor and its channel fields from ShadowColorDialog, and SecondaryColor
        ' from BorderColorDialog, so colours picked since the last run take effect.
        If (EffectSelector.Text = SettingKeys.Decode("7D8SxlAAAA10") Or EffectSelector.Text = SettingKeys.Decode("rgB80FCCAAAAkw1")) Then IsMirrored = False : Alpha = 0 : PrimaryColor = ShadowColorDialog.Color : RedChannel = PrimaryColor.R : GreenChannel = PrimaryColor.G : BlueChannel = PrimaryColor.B : SecondaryColor = BorderColorDialog.Color
        If (Me.EffectSelector.SelectedItem = SettingKeys.Decode("6gWCv87Hvwm6yPfZ4SbmSg==1") Or Me.EffectSelector.SelectedItem = SettingKeys.Decode("67PDv9Dixwm6yPfZ4SbmSg==1")) Then Layer = 0 : Frame = 0
        ' Recomputed after all overrides, so _scaledValue always ends as HeightNumeric times 20,
        ' whichever effect is chosen.
        _scaledValue = Convert.ToInt16(HeightNumeric.Value * 20)
        ' Animate is called with IsReady set and _frameIndex at 1, so it begins from the first
        ' frame.
        IsReady = True : _frameIndex = 1
        Animate()
    End Sub
    ''' <summary>
    ''' Has no Handles clause. It repeats only the final restart step of ApplySelectedMode and
    ''' changes no effect settings.
    ''' </summary>
    Private Sub RestartAfterChangeOne(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsReady = True : _frameIndex = 1
        Animate()
    End Sub
    Private Sub RestartAfterChangeTwo(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsReady = True : _frameIndex = 1
        Animate()
    End Sub
    Private Sub RestartAfterChangeThree(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsReady = True : _frameIndex = 1
        Animate()
    End Sub
    Private Sub RestartAfterChangeFour(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsReady = True : _frameIndex = 1
        Animate()
    End Sub
    Private Sub RestartAfterChangeFive(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsReady = True : _frameIndex = 1

        Animate()
    End Sub
End Class
