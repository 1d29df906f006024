' Builds and post-processes a sequence of frame bitmaps held in Sprites at indexes 1 to Cursor -
' 1. On load the form lists which numbered image sets exist on disk. LoadAndScaleImage steps a
' call counter and, when it wraps, loads the next numbered image of the chosen set and stretches
' it over BufferBitmapA. ApplyFrameEffects takes the frame count from _frameIndex into Cursor,
' draws value-1 outlines along dark/bright boundaries in every frame according to the colort
' setting, then restarts the frame timer at frame 1. SaveItem hands the same frame range to
' ItemFiles and closes the form.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Partial Public NotInheritable Class MainForm
    Inherits Form
    Dim BufferBitmapA As Bitmap
    Dim BufferBitmapB As Bitmap
    Dim OverlayBitmap As Bitmap
    Dim IsReady As Boolean


    ''' <summary>
    ''' Frame store with 10,000 slots (0 to 9999); the loops here use slots 1 to Cursor - 1 and
    ''' never slot 0, so frame indexes must stay at or below 9999.
    ''' </summary>
    Dim Sprites(9999) As Bitmap
    ''' <summary>
    ''' One past the last frame index, copied from _frameIndex when ApplyFrameEffects starts; every
    ''' later loop and SaveItem run up to Cursor - 1.
    ''' </summary>
    Dim Cursor As Short
    ''' <summary>
    ''' Shared loop index for the frame loops in ApplyFrameEffects, left at 1 when that method ends.
    ''' </summary>
    Dim _frameIndex As Short
    Dim TempBitmapB As Bitmap
    Dim Solarize, Posterize As Integer
    ''' <summary>
    ''' Number of the file LoadAndScaleImage probes within the selected set; a Byte that wraps from
    ''' 255 back to 1, so it reaches 0 only through the retry path.
    ''' </summary>
    Dim Flag As Byte
    ''' <summary>
    ''' Counts LoadAndScaleImage calls since Flag last advanced; it is compared against
    ''' LanguageComboBox.Text, which must convert to a number.
    ''' </summary>
    Dim Mode As Byte
    Private ThumbnailBitmap As Bitmap
    Function LoadAndScaleImage()
PO:
        ' Nothing is loaded unless the size option is checked and the selected set is not one of
        ' the three excluded entries.
        If SizeRadioButton.Checked = False Then Exit Function
        If Me.ThemeComboBox.Text = SettingKeys.Lookup("") Then Exit Function

        If Me.ThemeComboBox.Text = SettingKeys.Lookup("LHY") Then Exit Function

        If Me.ThemeComboBox.Text = SettingKeys.Lookup("HVQ[PHL") Then Exit Function

        ' Flag advances only once every N calls, where N is the number in LanguageComboBox.Text;
        ' e.g. N = 3 gives Mode 1, then 2, then 3, which resets Mode to 0 and adds 1 to Flag. With
        ' N at 0 or below, Flag advances on every call.
        Mode = Mode + 1
        If Mode >= LanguageComboBox.Text Then
            Mode = 0
            If Flag < 255 Then
                Flag = Flag + 1
            Else
                Flag = 1
            End If
        End If
        ' The path joins the startup folder, the set number shown in ThemeComboBox and Flag, so
        ' each Flag value probes a different file of the same set.
        If IO.File.Exists(Application.StartupPath + SettingKeys.Lookup(ChrW(16) & "^QVR^KVPQ" & ChrW(16)) + Me.ThemeComboBox.Text + SettingKeys.Lookup(ChrW(16)) & Flag & SettingKeys.Lookup(ChrW(17) & "]RO")) Then
            Me.ThumbnailBitmap = New Bitmap(Application.StartupPath + SettingKeys.Lookup(ChrW(16) & "^QVR^KVPQ" & ChrW(16)) + Me.ThemeComboBox.Text + SettingKeys.Lookup(ChrW(16)) & Flag & SettingKeys.Lookup(ChrW(17) & "]RO"))
            ' Only images smaller than 513 by 129 pixels are drawn; larger ones are loaded into
            ' ThumbnailBitmap but not drawn.
            If ThumbnailBitmap.Width < 513 Then
                If ThumbnailBitmap.Height < 129 Then
                    Dim i As Single
                    Dim j As Single
                    Dim g As Graphics = Graphics.FromImage(BufferBitmapA)
                    ' The scale factors stretch the image to cover BufferBitmapA exactly; e.g. a
                    ' 256 x 64 image on a 512 x 128 buffer gives j = 2 and i = 2, so drawing at
                    ' (0, 0) fills the buffer.
                    j = BufferBitmapA.Width / Me.ThumbnailBitmap.Width
                    i = BufferBitmapA.Height / Me.ThumbnailBitmap.Height
                    g.ResetTransform()
                    g.ScaleTransform(j, i)
                    g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)
                    g.DrawImage(Me.ThumbnailBitmap, 0, 0)
                End If
            End If
            Exit Function
        End If
        ' No file exists for the current Flag. At Flag 1 the search stops; otherwise Flag drops to
        ' 0 and the whole step repeats from PO, probing file 0 and advancing Mode on each pass
        ' until Mode wraps, which sets Flag to 1 for the last try.
        If Flag = 1 Then Exit Function
        Flag = 0
        GoTo PO
    End Function
    Function ApplyFrameEffects()
        ' IsReady is cleared while the frames are rebuilt and is not set again in this method.
        IsReady = False
        ToolsGroup.Enabled = True
        ' _frameIndex is taken here as one past the last frame, so Cursor becomes the exclusive
        ' upper bound of every frame loop below.
        Cursor = _frameIndex
        Dim rowOffset As Integer
        Dim index As Integer
        Dim bits As BitmapData
        Dim stride As Integer
        Dim lastRow As Integer
        Dim col As Integer
        Dim row As Integer
        Dim byteCount As Integer
        Dim scan As IntPtr
        Dim format As PixelFormat
        Dim area As Rectangle
        Dim pixels() As Byte
        Dim spare() As Byte
        Dim pass As Decimal
        Dim rowOffset2 As Integer
        Dim index2 As Integer
        Dim bits2 As BitmapData
        Dim stride2 As Integer
        Dim lastRow2 As Integer
        Dim col2 As Integer
        Dim row2 As Integer
        Dim byteCount2 As Integer
        Dim scan2 As IntPtr
        Dim format2 As PixelFormat
        Dim area2 As Rectangle
        Dim pixels2() As Byte
        Dim spare2() As Byte
        Dim pass2 As Decimal
        ' colort 0 outlines using the red channel only, and colort 2 checks red, green and blue in
        ' turn; any other value skips to the final copy loop.
        If WindowsApplication1.Settings1.Default.colort = 0 Then
            ' A pass count of zero leaves the frames untouched; 1 runs only the boundary step, and
            ' each further pass widens the outline by one pixel.
            If PassesNumericUpDown.Value <> 0 Then
                For _frameIndex = 1 To Cursor - 1
                    OverlayBitmap = Sprites(_frameIndex)
                    ' Locking as 24bpp gives three bytes per pixel in blue, green, red order, so
                    ' index + 2 is red, index + 1 green and index + 0 blue.
                    format = PixelFormat.Format24bppRgb
                    area = New Rectangle(0, 0, OverlayBitmap.Width, OverlayBitmap.Height)
                    bits = OverlayBitmap.LockBits(area, ImageLockMode.ReadWrite, format)
                    scan = bits.Scan0
                    ' Row length is Width * 3 plus Width Mod 4, which equals the padding needed to
                    ' round each row up to a multiple of four bytes; e.g. width 5 gives 15 + 1 =
                    ' 16 bytes per row, so height 10 copies 160 bytes.
                    byteCount = OverlayBitmap.Width * OverlayBitmap.Height * 3 + (OverlayBitmap.Width Mod 4) * OverlayBitmap.Height
                    pixels = New Byte(byteCount - 1) {}
                    spare = New Byte(byteCount - 1) {}
                    Marshal.Copy(scan, pixels, 0, byteCount)
                    stride = (OverlayBitmap.Width Mod 4) + OverlayBitmap.Width * 3
                    lastRow = OverlayBitmap.Height - 1
                    ' The last row is skipped so the pixel below (index + stride) stays inside the
                    ' buffer, and columns stop at stride - 6 so the right neighbour (index + 3)
                    ' stays in the same row.
                    For row = 0 To lastRow - 1
                        rowOffset = stride * row
                        For col = 0 To stride - 6 Step 3
                            index = col + rowOffset
                            ' A zero-red pixel whose right or lower neighbour has red above 5, or
                            ' a pixel with red above 5 whose right or lower neighbour has zero
                            ' red, becomes (1, 1, 1). Since 1 is nonzero, later tests no longer
                            ' treat a marked pixel as black.
                            If pixels(index + 2) = 0 Then
                                If pixels(index + 2 + 3) > 5 Then
                                    pixels(index + 2) = 1
                                    pixels(index + 1) = 1
                                    pixels(index + 0) = 1
                                End If
                            End If
                            If pixels(index + 2 + 3) = 0 Then
                                If pixels(index + 2) > 5 Then
                                    pixels(index + 2) = 1
                                    pixels(index + 1) = 1
                                    pixels(index + 0) = 1
                                End If
                            End If
                            If pixels(index + 2) = 0 Then
                                If pixels(index + 2 + stride) > 5 Then
                                    pixels(index + 2) = 1
                                    pixels(index + 1) = 1
                                    pixels(index + 0) = 1
                                End If
                            End If
                            If pixels(index + 2) > 5 Then
                                If pixels(index + 2 + stride) = 0 Then
                                    pixels(index + 2) = 1
                                    pixels(index + 1) = 1
                                    pixels(index + 0) = 1
                                End If
                            End If
                        Next
                    Next
                    ' Growth passes run Value - 1 times (e.g. 3 gives passes 0 and 1). A zero-red
                    ' pixel with a nonzero right or lower neighbour becomes 1; scan order visits
                    ' the left and upper pixels first, so a mark spreads only one pixel left or up
                    ' per pass.
                    For pass = 0 To PassesNumericUpDown.Value - 2
                        For row = 0 To lastRow - 1
                            rowOffset = stride * row
                            For col = 0 To stride - 6 Step 3
                                index = col + rowOffset
                                If pixels(index + 2) = 0 Then
                                    If pixels(index + 2 + 3) > 0 Then
                                        pixels(index + 2) = 1
                                        pixels(index + 1) = 1
                                        pixels(index + 0) = 1
                                    End If
                                End If
                                If pixels(index + 2) = 0 Then
                                    If pixels(index + 2 + stride) > 0 Then
                                        pixels(index + 2) = 1
                                        pixels(index + 1) = 1
                                        pixels(index + 0) = 1
                                    End If
                                End If
                            Next
                        Next
                    Next
                    ' The edited bytes must be copied back before UnlockBits, because after
                    ' unlocking, scan no longer points at the bitmap's pixel memory.
                    Marshal.Copy(pixels, 0, scan, byteCount)
                    OverlayBitmap.UnlockBits(bits)
                    Sprites(_frameIndex) = OverlayBitmap
                Next
            End If
        End If
        If WindowsApplication1.Settings1.Default.colort = 2 Then
            If PassesNumericUpDown.Value <> 0 Then
                For _frameIndex = 1 To Cursor - 1
                    OverlayBitmap = Sprites(_frameIndex)
                    format2 = PixelFormat.Format24bppRgb
                    area2 = New Rectangle(0, 0, OverlayBitmap.Width, OverlayBitmap.Height)
                    bits2 = OverlayBitmap.LockBits(area2, ImageLockMode.ReadWrite, format2)
                    scan2 = bits2.Scan0
                    byteCount2 = OverlayBitmap.Width * OverlayBitmap.Height * 3 + (OverlayBitmap.Width Mod 4) * OverlayBitmap.Height
                    pixels2 = New Byte(byteCount2 - 1) {}
                    spare2 = New Byte(byteCount2 - 1) {}
                    Marshal.Copy(scan2, pixels2, 0, byteCount2)
                    stride2 = (OverlayBitmap.Width Mod 4) + OverlayBitmap.Width * 3
                    lastRow2 = OverlayBitmap.Height - 1
                    ' Same boundary rule as for colort 0, applied to red, then green, then blue in
                    ' three separate sweeps. A pixel marked in an earlier sweep holds 1 in all
                    ' channels, so it counts as nonzero in the later sweeps.
                    For row2 = 0 To lastRow2 - 1
                        rowOffset2 = stride2 * row2
                        For col2 = 0 To stride2 - 6 Step 3
                            index2 = col2 + rowOffset2
                            If pixels2(index2 + 2) = 0 Then
                                If pixels2(index2 + 2 + 3) > 5 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                            If pixels2(index2 + 2 + 3) = 0 Then
                                If pixels2(index2 + 2) > 5 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                            If pixels2(index2 + 2) = 0 Then
                                If pixels2(index2 + 2 + stride2) > 5 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                            If pixels2(index2 + 2) > 5 Then
                                If pixels2(index2 + 2 + stride2) = 0 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                        Next
                    Next
                    For row2 = 0 To lastRow2 - 1
                        rowOffset2 = stride2 * row2
                        For col2 = 0 To stride2 - 6 Step 3
                            index2 = col2 + rowOffset2
                            If pixels2(index2 + 1) = 0 Then
                                If pixels2(index2 + 1 + 3) > 5 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                            If pixels2(index2 + 1 + 3) = 0 Then
                                If pixels2(index2 + 1) > 5 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                            If pixels2(index2 + 1) = 0 Then
                                If pixels2(index2 + 1 + stride2) > 5 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                            If pixels2(index2 + 1) > 5 Then
                                If pixels2(index2 + 1 + stride2) = 0 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                        Next
                    Next
                    For row2 = 0 To lastRow2 - 1
                        rowOffset2 = stride2 * row2
                        For col2 = 0 To stride2 - 6 Step 3
                            index2 = col2 + rowOffset2
                            If pixels2(index2 + 0) = 0 Then
                                If pixels2(index2 + 0 + 3) > 5 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                            If pixels2(index2 + 0 + 3) = 0 Then
                                If pixels2(index2 + 0) > 5 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                            If pixels2(index2 + 0) = 0 Then
                                If pixels2(index2 + 0 + stride2) > 5 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                            If pixels2(index2 + 0) > 5 Then
                                If pixels2(index2 + 0 + stride2) = 0 Then
                                    pixels2(index2 + 2) = 1
                                    pixels2(index2 + 1) = 1
                                    pixels2(index2 + 0) = 1
                                End If
                            End If
                        Next
                    Next
                    ' Growth here tests and sets the red byte only, so grown pixels keep their
                    ' green and blue values.
                    For pass2 = 0 To PassesNumericUpDown.Value - 2
                        For row2 = 0 To lastRow2 - 1
                            rowOffset2 = stride2 * row2
                            For col2 = 0 To stride2 - 6 Step 3
                                index2 = col2 + rowOffset2
                                If pixels2(index2 + 2) = 0 Then
                                    If pixels2(index2 + 2 + 3) > 0 Then pixels2(index2 + 2) = 1
                                End If
                                If pixels2(index2 + 2) = 0 Then
                                    If pixels2(index2 + 2 + stride2) > 0 Then pixels2(index2 + 2) = 1
                                End If
                            Next
                        Next
                    Next
                    Marshal.Copy(pixels2, 0, scan2, byteCount2)
                    OverlayBitmap.UnlockBits(bits2)
                    Sprites(_frameIndex) = OverlayBitmap
                Next
            End If
        End If
        ' Each frame is routed through BufferBitmapB so RenderFrame sees it there. The bitmap
        ' sized from the AnimationWidth and AnimationHeight settings is replaced by the frame on
        ' the next line.
        For _frameIndex = 1 To Cursor - 1
            BufferBitmapB = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
            BufferBitmapB = Sprites(_frameIndex)
            RenderFrame()
            Sprites(_frameIndex) = BufferBitmapB
        Next
        ' Playback restarts from frame 1 once every frame has been processed.
        FrameTimer.Enabled = True
        _frameIndex = 1
    End Function
    Sub RenderFrame()
        ' Each finished frame passes through BufferBitmapB here (ApplyFrameEffects); it is kept as drawn.
    End Sub
    ''' <summary>
    ''' Probes set numbers 1 to 300 and lists only those whose file for Flag 1 exists, using the
    ''' same path LoadAndScaleImage builds, so each listed set has at least that file.
    ''' </summary>
    Private Sub LoadBackgroundSets(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim n As Short
        For n = 1 To 300
            If IO.File.Exists(Application.StartupPath + SettingKeys.Lookup(ChrW(16) & "^QVR^KVPQ" & ChrW(16)) + CStr(n) + SettingKeys.Lookup(ChrW(16)) & 1 & SettingKeys.Lookup(ChrW(17) & "]RO")) Then
                ThemeComboBox.Items.Add(n)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collects frames 1 to Cursor - 1 in order, the same range ApplyFrameEffects processed, and
    ''' passes them with the MessageTextBox text to ItemFiles.SaveItemFrames before the form closes.
    ''' With Cursor at 1 or less the list is empty.
    ''' </summary>
    Private Sub SaveItem(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        Dim frames As New List(Of Bitmap)
        For i As Integer = 1 To Cursor - 1
            frames.Add(Sprites(i))
        Next
        ItemFiles.SaveItemFrames(frames, MessageTextBox.Text)
        Close()
    End Sub
End Class
