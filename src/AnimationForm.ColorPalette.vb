' Connects this form's controls to shared animation state (_currentRed/_currentGreen/_currentBlue,
' _statusText, _frameDelay, _isRunning, _frameIndex) and re-enables RefreshTimer3 whenever that
' state changes. Most buttons forward a fixed numeric code to HandleCommand. A color is chosen
' either from ColorPicker or by clicking a pixel of the preview strip, and RenderFrame is then
' called with _frameIndex rewound to 0. BuildPalette draws a 192x24 preview strip whose layout
' depends on the settings colort and ShowHints. The RefreshTimer tick fills two combo boxes from
' numbered image files once and then passes control to RefreshTimer3.
Imports System.IO

Partial Public NotInheritable Class AnimationForm
    Inherits System.Windows.Forms.Form
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Each button handler here only forwards a fixed command code to HandleCommand, and that code
    ''' alone selects the action, e.g. ActionButton42 sends 200 and ActionButton01 sends 8; the
    ''' button numbers and the codes do not follow each other.
    ''' </summary>
    Private Sub Apply200Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton42.Click
        HandleCommand(200)
    End Sub

    Private Sub Apply201Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton43.Click
        HandleCommand(201)
    End Sub

    Private Sub Apply9Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton02.Click
        HandleCommand(9)
    End Sub
    Private Sub Apply11Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton04.Click
        HandleCommand(11)
    End Sub


    Private Sub Apply10Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton03.Click
        HandleCommand(10)
    End Sub

    Private Sub Apply8Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton01.Click
        HandleCommand(8)
    End Sub

    ''' <summary>
    ''' Editing the search text clears the status, rewinds _currentPosition to 0 and re-enables
    ''' RefreshTimer3, so the next timer pass works from the first position of the new text.
    ''' </summary>
    Private Sub ResetStatusAndEnable(ByVal e As System.Object, ByVal g As System.EventArgs) Handles SearchTextBox.TextChanged
        _statusText = Localizer.GetString("")
        _currentPosition = 0
        RefreshTimer3.Enabled = True
    End Sub

    Private Sub Apply205Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton44.Click
        HandleCommand(205)
    End Sub

    ''' <summary>
    ''' NextButton uses the same command-code path as the numbered buttons, with code 206.
    ''' </summary>
    Private Sub Apply206Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles NextButton.Click
        HandleCommand(206)
    End Sub


    Private Sub Apply21Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton06.Click
        HandleCommand(21)
    End Sub
    Private Sub Apply22Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton07.Click
        HandleCommand(22)

    End Sub

    Private Sub Apply23Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton08.Click
        HandleCommand(23)

    End Sub

    Private Sub Apply24Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton09.Click
        HandleCommand(24)

    End Sub

    Private Sub Apply25Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton10.Click
        HandleCommand(25)
    End Sub


    Private Sub Apply26Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton11.Click
        HandleCommand(26)

    End Sub

    ''' <summary>
    ''' The codes jump from 26 to 28 here: ActionButton11 sends 26 and ActionButton12 sends 28, so
    ''' no handler in this class sends 27.
    ''' </summary>
    Private Sub Apply28Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton12.Click
        HandleCommand(28)

    End Sub

    Private Sub Apply29Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton13.Click
        HandleCommand(29)

    End Sub

    Private Sub Apply30Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton14.Click
        HandleCommand(30)

    End Sub


    Private Sub Apply31Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton15.Click
        HandleCommand(31)
    End Sub


    Private Sub Apply32Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton16.Click
        HandleCommand(32)
    End Sub

    Private Sub Apply33Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton17.Click
        HandleCommand(33)

    End Sub

    ''' <summary>
    ''' This group sends 65 to 69 from ActionButton33 to ActionButton37, one code per button in
    ''' order.
    ''' </summary>
    Private Sub Apply65Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton33.Click
        HandleCommand(65)

    End Sub

    Private Sub Apply66Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton34.Click
        HandleCommand(66)

    End Sub

    Private Sub Apply67Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton35.Click
        HandleCommand(67)

    End Sub

    Private Sub Apply68Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton36.Click
        HandleCommand(68)

    End Sub

    Private Sub Apply69Click(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ActionButton37.Click
        HandleCommand(69)

    End Sub

    ''' <summary>
    ''' Works like the search-text handler but leaves _currentPosition unchanged, so toggling the
    ''' option does not rewind the position.
    ''' </summary>
    Private Sub ClearStatusAndEnable(ByVal e As System.Object, ByVal g As System.EventArgs) Handles OptionCheckBox.CheckedChanged
        _statusText = Localizer.GetString("")
        RefreshTimer3.Enabled = True
    End Sub

    ''' <summary>
    ''' Picking is handled by the MouseDown handler below; this Click handler does nothing.
    ''' </summary>
    Private Sub HandleEmptyClick(ByVal e As System.Object, ByVal g As System.EventArgs) Handles PreviewPictureBox.Click

    End Sub

    ''' <summary>
    ''' Reads the pixel under the mouse from the preview image. g.X and g.Y are used directly as
    ''' bitmap coordinates, so a point outside the image makes GetPixel throw. A missing image
    ''' throws as well, and the empty Catch then leaves every field and the timer as they were.
    ''' </summary>
    Private Sub PickColorFromImage(ByVal e As System.Object, ByVal g As System.Windows.Forms.MouseEventArgs) Handles PreviewPictureBox.MouseDown
        Try
            Dim mypic As Bitmap
            mypic = New Bitmap(192, 24, Imaging.PixelFormat.Format24bppRgb)
            mypic = PreviewPictureBox.Image
            Dim i As Color
            i = mypic.GetPixel(g.X, g.Y)
            ' The picked color is stored both in ColorPicker and in the three channel fields, so a
            ' later ChooseColor dialog opens on the same color.
            ColorPicker.Color = i
            _currentRed = i.R
            _currentGreen = i.G
            _currentBlue = i.B
            RefreshTimer3.Enabled = True
            _statusText = Localizer.GetString("")
            ' A click always uses a fixed delay of 40, while ChooseColor takes its delay from the
            ' AnimationWidth setting.
            _frameDelay = 40
            _isRunning = True
            ' Rewinding _frameIndex to 0 before RenderFrame restarts the animation from its first
            ' frame with the new color.
            _frameIndex = 0
            RenderFrame()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The ShowDialog result is not checked. If the dialog is cancelled, ColorPicker.Color keeps
    ''' its previous value and that value is applied again, still restarting the animation.
    ''' </summary>
    Private Sub ChooseColor(ByVal e As System.Object, ByVal g As System.EventArgs) Handles ApplyButton.Click
        ColorPicker.ShowDialog()
        _currentRed = ColorPicker.Color.R
        _currentGreen = ColorPicker.Color.G
        _currentBlue = ColorPicker.Color.B
        _statusText = Localizer.GetString("")
        ' CShort throws an OverflowException when the setting is outside the Short range of -32768
        ' to 32767.
        _frameDelay = CShort(WindowsApplication1.Settings1.Default.AnimationWidth)
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        RefreshTimer3.Enabled = True
    End Sub

    ''' <summary>
    ''' Starts from color1 and then, by colort 0 to 3, draws the preview strip as gradient ramps
    ''' when ShowHints is set or as flat swatches otherwise, enabling or disabling ApplyButton,
    ''' CloseButton, ActionButton38 and ActionButton39 to match. For any other colort value no
    ''' branch runs and the preview image is left as it was.
    ''' </summary>
    Public Sub BuildPalette()
        ColorPicker.Color = WindowsApplication1.Settings1.Default.color1
        _currentRed = WindowsApplication1.Settings1.Default.color1.R
        _currentGreen = WindowsApplication1.Settings1.Default.color1.G
        _currentBlue = WindowsApplication1.Settings1.Default.color1.B
        _backColor = Color.Black

        ' The strip width of 192 equals 256 - 64, so a ramp loop q = 64 To 255 maps exactly onto
        ' columns q - 64 = 0 to 191.
        Dim mypic, tmp, m As Bitmap
        mypic = New Bitmap(192, 24, Imaging.PixelFormat.Format24bppRgb)
        tmp = New Bitmap(192, 24, Imaging.PixelFormat.Format24bppRgb)
        m = New Bitmap(192, 24, Imaging.PixelFormat.Format24bppRgb)

        ' colort 0 is single-color mode. When UseSrgb is False it draws a red ramp or a color1
        ' swatch, and when it is True it draws a gray ramp or a white swatch.
        If WindowsApplication1.Settings1.Default.colort = 0 Then
            If WindowsApplication1.Settings1.Default.UseSrgb = False Then
                If WindowsApplication1.Settings1.Default.ShowHints Then
                    Dim y As Short
                    For y = 0 To 23
                        Dim q As Short
                        Dim z As Color
                        ' Red ramp: column 0 gets (64,0,0) and column 191 gets (255,0,0), e.g. q =
                        ' 100 draws (100,0,0) at column 36.
                        For q = 64 To 255
                            z = Color.FromArgb(q, 0, 0)
                            mypic.SetPixel(q - 64, y, z)
                        Next q
                    Next y
                    ApplyButton.Enabled = True

                    ApplyButton.Enabled = True
                    ActionButton38.Enabled = True
                    ActionButton39.Enabled = True

                Else
                    Dim y As Short
                    For y = 0 To 23
                        ' Only columns 96 to 191 are filled, so the left half keeps the new
                        ' bitmap's initial contents.
                        For q As Short = 96 To 191
                            mypic.SetPixel(q, y, WindowsApplication1.Settings1.Default.color1)
                        Next
                    Next y
                    CloseButton.Enabled = True

                    ApplyButton.Enabled = False
                    ActionButton38.Enabled = False
                    ActionButton39.Enabled = False
                End If
                PreviewPictureBox.Image = mypic
            Else
                ' In this branch the current color is forced to white, replacing the color1 values
                ' read at the start of the method.
                _currentRed = 255
                _currentGreen = 255
                _currentBlue = 255
                ColorPicker.Color = Color.White
                If WindowsApplication1.Settings1.Default.ShowHints Then
                    Dim y As Short
                    Dim z As Color
                    For y = 0 To 23
                        For q As Short = 64 To 255
                            ' Equal channels give a gray ramp from (64,64,64) at column 0 to white
                            ' at column 191.
                            z = Color.FromArgb(q, q, q)
                            mypic.SetPixel(q - 64, y, z)
                        Next q
                    Next y
                    ApplyButton.Enabled = True

                    ApplyButton.Enabled = True
                    ActionButton38.Enabled = True
                    ActionButton39.Enabled = True
                Else
                    Dim y As Short
                    For y = 0 To 23
                        For q As Short = 96 To 191
                            mypic.SetPixel(q, y, Color.White)
                        Next
                    Next y
                    CloseButton.Enabled = True

                    ApplyButton.Enabled = False
                    ActionButton38.Enabled = False
                    ActionButton39.Enabled = False
                End If
                PreviewPictureBox.Image = mypic

            End If
        End If
        ' colort 1 is two-color mode. The fourth color cw is the channel-wise sum of color1 and
        ' color2, clamped at 255. For example, (200,50,0) + (100,50,30) gives rm = 300, which is
        ' clamped to 255, so cw = (255,100,30). Short holds sums up to 510 without overflow.
        If WindowsApplication1.Settings1.Default.colort = 1 Then
            Dim black, c1, c2, cw As Color
            black = Color.Black
            c1 = WindowsApplication1.Settings1.Default.color1
            c2 = WindowsApplication1.Settings1.Default.color2

            ''''' COLOR WHITE
            Dim r1, g1, b1, r2, g2, b2, rm, gm, bm As Short
            r1 = WindowsApplication1.Settings1.Default.color1.R
            g1 = WindowsApplication1.Settings1.Default.color1.G
            b1 = WindowsApplication1.Settings1.Default.color1.B
            r2 = WindowsApplication1.Settings1.Default.color2.R
            g2 = WindowsApplication1.Settings1.Default.color2.G
            b2 = WindowsApplication1.Settings1.Default.color2.B
            rm = r1 + r2
            gm = g1 + g2
            bm = b1 + b2
            If rm > 255 Then rm = 255
            If gm > 255 Then gm = 255
            If bm > 255 Then bm = 255
            cw = Color.FromArgb(rm, gm, bm)
            ''''''''''' COLOR WHITE

            If WindowsApplication1.Settings1.Default.ShowHints Then
                Dim y, q, w, u As Short
                Dim z As Color
                ' Hint mode splits the strip into a red ramp on rows 0 to 11 and a green ramp on
                ' rows 12 to 23.
                For y = 0 To 11
                    For q = 64 To 255
                        z = Color.FromArgb(q, 0, 0)
                        mypic.SetPixel(q - 64, y, z)
                    Next q
                Next y
                For u = 12 To 23
                    For w = 64 To 255
                        z = Color.FromArgb(0, w, 0)
                        mypic.SetPixel(w - 64, u, z)
                    Next w
                Next u
                PreviewPictureBox.Image = tmp
                CloseButton.Enabled = True

                ApplyButton.Enabled = True
                ActionButton38.Enabled = True
                ActionButton39.Enabled = True
            Else
                Dim y, q As Short
                ' Swatch mode draws four 48-column bands (4 x 48 = 192): black, color1, color2 and
                ' the mixed color cw.
                For y = 0 To 23
                    For q = 0 To 47
                        mypic.SetPixel(q, y, black)
                    Next
                Next y
                For y = 0 To 23
                    For q = 48 To 95
                        mypic.SetPixel(q, y, c1)
                    Next
                Next y
                For y = 0 To 23
                    For q = 96 To 143
                        mypic.SetPixel(q, y, c2)
                    Next
                Next y
                For y = 0 To 23
                    For q = 144 To 191
                        mypic.SetPixel(q, y, cw)
                    Next
                Next y


                CloseButton.Enabled = False

                ApplyButton.Enabled = False
                ActionButton38.Enabled = False
                ActionButton39.Enabled = False
            End If
            ' Whatever image the branch assigned, the strip ends up showing mypic.
            PreviewPictureBox.Image = mypic
        End If
        ' colort 2 uses eight fixed colors. Hint mode draws three 8-row ramps for red, green and
        ' blue. Swatch mode draws eight 24-column bands (8 x 24 = 192), with red, lime, blue,
        ' yellow, magenta, cyan and white in columns 24 to 191.
        If WindowsApplication1.Settings1.Default.colort = 2 Then
            Dim c2, c3, c4, c5, c6, c7, c8 As Color
            c2 = Color.Red
            c3 = Color.Lime
            c4 = Color.Blue
            c5 = Color.Yellow
            c6 = Color.Magenta
            c7 = Color.Cyan
            c8 = Color.White
            Dim z As Color
            If WindowsApplication1.Settings1.Default.ShowHints Then
                Dim y, q As Short
                For y = 0 To 7
                    For q = 64 To 255
                        z = Color.FromArgb(q, 0, 0)
                        mypic.SetPixel(q - 64, y, z)
                    Next q
                Next y

                For y = 8 To 15
                    For q = 64 To 255
                        z = Color.FromArgb(0, q, 0)
                        mypic.SetPixel(q - 64, y, z)
                    Next q
                Next y
                PreviewPictureBox.Image = tmp

                For y = 16 To 23
                    For q = 64 To 255
                        z = Color.FromArgb(0, 0, q)
                        mypic.SetPixel(q - 64, y, z)
                    Next q
                Next y
                ' This assignment is the one that remains visible, because mypic holds all three
                ' ramps by this point.
                PreviewPictureBox.Image = mypic

                CloseButton.Enabled = True
                ApplyButton.Enabled = True
                ActionButton38.Enabled = True
                ActionButton39.Enabled = True
            Else
                Dim y, q As Short
                For y = 0 To 23
                    For q = 0 To 23

                        mypic.SetPixel(q, y, z)
                    Next
                Next y

                For y = 0 To 23
                    For q = 24 To 47
                        mypic.SetPixel(q, y, c2)
                    Next
                Next y

                For y = 0 To 23
                    For q = 48 To 71
                        mypic.SetPixel(q, y, c3)
                    Next
                Next y

                For y = 0 To 23
                    For q = 72 To 95
                        mypic.SetPixel(q, y, c4)
                    Next
                Next y

                For y = 0 To 23
                    For q = 96 To 119
                        mypic.SetPixel(q, y, c5)
                    Next
                Next y
                For y = 0 To 23
                    For q = 120 To 143
                        mypic.SetPixel(q, y, c6)
                    Next
                Next y
                For y = 0 To 23
                    For q = 144 To 167
                        mypic.SetPixel(q, y, c7)
                    Next
                Next y
                For y = 0 To 23
                    For q = 168 To 191
                        mypic.SetPixel(q, y, c8)
                    Next
                Next y

                CloseButton.Enabled = False

                ApplyButton.Enabled = False
                ActionButton38.Enabled = False
                ActionButton39.Enabled = False
            End If
            PreviewPictureBox.Image = mypic
        End If
        ' colort 3 always draws the three RGB ramps and enables all four buttons, whatever
        ' ShowHints is.
        If WindowsApplication1.Settings1.Default.colort = 3 Then
            Dim y As Short
            Dim q As Short
            Dim z As Color
            For y = 0 To 7
                For q = 64 To 255
                    z = Color.FromArgb(q, 0, 0)
                    mypic.SetPixel(q - 64, y, z)
                Next q
            Next y

            For y = 8 To 15
                For q = 64 To 255
                    z = Color.FromArgb(0, q, 0)
                    mypic.SetPixel(q - 64, y, z)
                Next q
            Next y
            PreviewPictureBox.Image = tmp
            For y = 16 To 23
                For q = 64 To 255
                    z = Color.FromArgb(0, 0, q)
                    mypic.SetPixel(q - 64, y, z)
                Next q
            Next y
            PreviewPictureBox.Image = mypic
            CloseButton.Enabled = True

            ApplyButton.Enabled = True
            ActionButton38.Enabled = True
            ActionButton39.Enabled = True
        End If
    End Sub
    Private Sub CloseForm(ByVal e As System.Object, ByVal g As System.EventArgs) Handles CancelButton.Click
        Close()
    End Sub

    ''' <summary>
    ''' AutoSaveTimer is stopped first so it cannot fire during the save and close. The first
    ''' _frameCount entries of _renderedFrames are copied and passed to ItemFiles.SaveItemFrames
    ''' with the search text, so _frameCount must not exceed the number of rendered frames.
    ''' </summary>
    Private Sub SaveItem(ByVal e As System.Object, ByVal g As System.EventArgs) Handles SaveButton.Click
        AutoSaveTimer.Enabled = False
        Dim frames As New List(Of Bitmap)
        For index As Integer = 0 To _frameCount - 1
            frames.Add(_renderedFrames(index))
        Next
        ItemFiles.SaveItemFrames(frames, SearchTextBox.Text)
        Close()
    End Sub

    ''' <summary>
    ''' RefreshTimer disables itself at the end, so each time it is enabled this handler runs once
    ''' and then hands over to RefreshTimer3. SortComboBox gets three fixed entries, then each
    ''' number from 1 to 500 whose matching file exists and whose image is no larger than 64x32.
    ''' </summary>
    Private Sub LoadResources(ByVal e As System.Object, ByVal g As System.EventArgs) Handles RefreshTimer.Tick
        SortComboBox.Items.Clear()
        SortComboBox.Items.Add(Localizer.GetString(""))
        SortComboBox.Items.Add(Localizer.GetString(""))
        SortComboBox.Items.Add(Localizer.GetString(""))

        Dim i As Short
        For i = 1 To 500
            ' The path is the startup folder, a localized prefix, the number as text and a
            ' localized suffix; the same string is built again on the next line to load the image.
            If File.Exists(Application.StartupPath & Localizer.GetString(ChrW(16) & "]PM[ZM" & ChrW(16)) & CStr(i) & Localizer.GetString(ChrW(17) & "]RO")) = True Then
                ' The previous _sourceImage3 is disposed before it is replaced, so only one of
                ' these bitmaps is held at a time; this requires _sourceImage3 to hold a bitmap
                ' before the first file is found.
                _sourceImage3.Dispose()
                _sourceImage3 = New Bitmap(Application.StartupPath & Localizer.GetString(ChrW(16) & "]PM[ZM" & ChrW(16)) & CStr(i) & Localizer.GetString(ChrW(17) & "]RO"))
                If _sourceImage3.Width <= 64 Then
                    If _sourceImage3.Height <= 32 Then
                        SortComboBox.Items.Add(i)
                    End If
                End If
            End If
        Next


        FilterComboBox.Items.Clear()
        FilterComboBox.Items.Add(Localizer.GetString(""))
        ' The loop counter is the field _setIndex itself, so after the loop it holds 301, and any
        ' other code reading it sees that value.
        For _setIndex = 1 To 300
            Dim ok As Boolean = True
            ' For each set, variants 1 and 2 are checked and size-limited to 512x128, but a set is
            ' added only on n = 2. For example, if set 5 has a second file of 400x100, 5 is added
            ' to FilterComboBox and _variantIndexes(5) becomes 2.
            For n As Short = 1 To 2
                If File.Exists(Application.StartupPath & Localizer.GetString(ChrW(16) & "^QVR^KVPQ" & ChrW(16)) & CStr(_setIndex) & Localizer.GetString(ChrW(16)) & CStr(n) & Localizer.GetString(ChrW(17) & "]RO")) Then
                    _sourceImage2 = New Bitmap(Application.StartupPath & Localizer.GetString(ChrW(16) & "^QVR^KVPQ" & ChrW(16)) & CStr(_setIndex) & Localizer.GetString(ChrW(16)) & CStr(n) & Localizer.GetString(ChrW(17) & "]RO"))
                    If _sourceImage2.Width <= 512 Then
                        If _sourceImage2.Height <= 128 Then
                            If ok = True Then
                                If n > 1 Then
                                    ok = False
                                    FilterComboBox.Items.Add(_setIndex)
                                    _variantIndexes(_setIndex) = CByte(n)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next
        RefreshTimer.Enabled = False
        RefreshTimer3.Enabled = True

    End Sub

    ''' <summary>
    ''' Selecting a filter resets _fileCounter and derives the delay as 20 per ThresholdInput step,
    ''' e.g. a value of 3 gives _frameDelay = 60. Values above 1638 exceed the Short range, and
    ''' CShort then throws.
    ''' </summary>
    Private Sub ApplySpeed(ByVal e As System.Object, ByVal g As System.EventArgs) Handles FilterComboBox.SelectedIndexChanged
        _fileCounter = 0
        _frameDelay = CShort(ThresholdInput.Value * 20)
        _statusText = Localizer.GetString("")
        RefreshTimer3.Enabled = True
    End Sub

End Class
