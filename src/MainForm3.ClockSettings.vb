' Builds clock-face, hand and text bitmaps with GDI+, overlays the non-black pixels of a bitmap
' into the shared byte buffers _primaryData and _secondaryData, and handles the editor controls
' that change clock settings. Every setting handler writes one control value into a settings array
' indexed by (panel, _currentPage2, _selectedSlot), then enables RefreshTimer2 so a redraw
' follows. The text renderers read the same arrays, indexed by _frameIndex3 or _selectedSlot, to
' size their bitmaps and pick a font. The ring renderers use the class field _frameIndex as their
' loop counter, so calling them changes that field. ApplyAndLaunchPreview records the selected
' slot's size in the application settings, asks for a file and opens PreviewForm modally while
' AnimationTimer is paused.
Imports Persia
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.IO
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region
    
    ''' <summary>
    ''' Copies every non-black pixel of source into _secondaryData at the same byte offset and
    ''' leaves the buffer unchanged where source is pure black, so black works as a transparent key
    ''' and repeated calls layer images onto the buffer. _secondaryData must hold at least byteCount
    ''' bytes for this bitmap, or an IndexOutOfRangeException is raised.
    ''' </summary>
    Public Function CaptureMaskA(ByRef source As System.Drawing.Bitmap) As Boolean
        Dim data As System.Drawing.Imaging.BitmapData
        Dim byteCount As Integer
        Dim pointer As IntPtr
        Dim format As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
        Dim area As Drawing.Rectangle = New Drawing.Rectangle(0, 0, source.Width, source.Height)
        data = source.LockBits(area, ImageLockMode.ReadWrite, format)
        pointer = data.Scan0
        ' For 24-bit rows GDI+ pads each row to a multiple of 4 bytes, and the padding per row
        ' equals Width Mod 4. For example, width 5 gives 15 data bytes, a 16-byte stride and 1
        ' padding byte, which is 5 Mod 4.
        byteCount = source.Width * source.Height * 3 + (source.Width Mod 4) * source.Height
        Dim bytes(byteCount - 1) As Byte
        Marshal.Copy(pointer, bytes, 0, byteCount)
        ' Writes the same bytes back unchanged, so the bitmap keeps its content and only the local
        ' copy is read below.
        Marshal.Copy(bytes, 0, pointer, byteCount)
        ' The bitmap must be unlocked before anything else uses it, so the scan below reads only
        ' the managed copy.
        source.UnlockBits(data)
        Dim startIndex As Integer = 0
        Dim index As Integer
        ' Each triple is read in the bitmap's blue, green, red order. The upper bound keeps index
        ' + 2 inside the array. With byteCount 300 the last index visited is 294, so bytes 297 to
        ' 299 are not examined.
        For index = startIndex To byteCount - 4 Step 3
            ' A triple counts as opaque when any channel is above zero. Only an exact (0, 0, 0) is
            ' skipped.
            If bytes(index + 0) > 0 Or bytes(index + 1) > 0 Or bytes(index + 2) > 0 Then
                _secondaryData(index + 0) = bytes(index + 0)
                _secondaryData(index + 1) = bytes(index + 1)
                _secondaryData(index + 2) = bytes(index + 2)
            End If
        Next index
    End Function
    ''' <summary>
    ''' Same overlay as CaptureMaskA, but writes into _primaryData. That buffer must likewise hold
    ''' at least byteCount bytes.
    ''' </summary>
    Public Function CaptureMaskB(ByRef source As System.Drawing.Bitmap) As Boolean
        Dim data As System.Drawing.Imaging.BitmapData
        Dim byteCount As Integer
        Dim pointer As IntPtr
        Dim format As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
        Dim area As Drawing.Rectangle = New Drawing.Rectangle(0, 0, source.Width, source.Height)
        data = source.LockBits(area, ImageLockMode.ReadWrite, format)
        pointer = data.Scan0
        byteCount = source.Width * source.Height * 3 + (source.Width Mod 4) * source.Height
        Dim bytes(byteCount - 1) As Byte
        Marshal.Copy(pointer, bytes, 0, byteCount)
        Marshal.Copy(bytes, 0, pointer, byteCount)
        source.UnlockBits(data)
        Dim startIndex As Integer = 0
        Dim index As Integer
        For index = startIndex To byteCount - 4 Step 3
            If bytes(index + 0) > 0 Or bytes(index + 1) > 0 Or bytes(index + 2) > 0 Then
                _primaryData(index + 0) = bytes(index + 0)
                _primaryData(index + 1) = bytes(index + 1)
                _primaryData(index + 2) = bytes(index + 2)
            End If
        Next index
    End Function
    ''' <summary>
    ''' Renders text into a bitmap the size of the frame at _frameIndex3, on a black background,
    ''' using that frame's font name and style at 16 pixels. scaleX and scaleY are in tenths, and
    ''' the offsets move the text in pixels.
    ''' </summary>
    Private Function RenderTextBitmap(ByRef offsetX As Short, ByRef offsetY As Short, ByRef scaleX As Short, ByRef scaleY As Short, ByRef text As String, ByRef textColor As Color, ByRef persianDigits As Boolean) As Drawing.Bitmap
        ' The scale factors cancel through the integer division, so the size is right minus left
        ' by bottom minus top. For example, right 120, left 20 and _scaleX2 3 give (360 - 60) \ 3
        ' = 100 pixels. If _scaleX2 or _scaleY2 is zero, a DivideByZeroException is raised.
        Dim result As New Bitmap((_rightEdge(panel, _currentPage2, _frameIndex3) * _scaleX2 - _leftEdge(panel, _currentPage2, _frameIndex3) * _scaleX2) \ _scaleX2, (_bottomEdge(panel, _currentPage2, _frameIndex3) * _scaleY2 - _originY(panel, _currentPage2, _frameIndex3) * _scaleY2) \ _scaleY2, Imaging.PixelFormat.Format24bppRgb)
        Dim canvas As Graphics = Graphics.FromImage(result)
        Dim transform As New Matrix()
        ' Translate is appended and Scale is prepended by default, so glyphs are scaled first and
        ' then shifted. scaleX 15 draws at 1.5 times size, offsetX 10 moves the text 10 unscaled
        ' pixels right, and a positive offsetY moves it up.
        transform.Translate(offsetX, -offsetY, MatrixOrder.Append)
        transform.Scale(scaleX / 10, scaleY / 10)
        canvas.Transform = transform
        Dim displayText As String
        If persianDigits = True Then
            ' The Persia library swaps the digits in the text for Persian digits before drawing.
            displayText = Persia.Number.ConvertToPersian(text)
        Else
            displayText = text
        End If
        Dim brush As New SolidBrush(textColor)
        ' A black background matches the transparent key of CaptureMaskA and CaptureMaskB, so only
        ' the glyph pixels are overlaid when the result is captured.
        canvas.Clear(Color.Black)
        ' If building the font or drawing throws, for example for a style the family lacks, the
        ' error is swallowed and the plain black bitmap is returned.
        Try
            canvas.DrawString(displayText, New Font(_fontNames(panel, _currentPage2, _frameIndex3), 16, _fontStyleGrid(panel, _currentPage2, _frameIndex3), GraphicsUnit.Pixel), brush, 0, 0)
        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Identical to RenderTextBitmap except that size, font and style come from the entry at
    ''' _selectedSlot instead of _frameIndex3.
    ''' </summary>
    Private Function RenderTextBitmapBySlot(ByRef offsetX As Short, ByRef offsetY As Short, ByRef scaleX As Short, ByRef scaleY As Short, ByRef text As String, ByRef textColor As Color, ByRef persianDigits As Boolean) As Drawing.Bitmap
        Dim result As New Bitmap((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2 - _leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) \ _scaleX2, (_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2 - _originY(panel, _currentPage2, _selectedSlot) * _scaleY2) \ _scaleY2, Imaging.PixelFormat.Format24bppRgb)
        Dim canvas As Graphics = Graphics.FromImage(result)
        Dim transform As New Matrix()
        transform.Translate(offsetX, -offsetY, MatrixOrder.Append)
        transform.Scale(scaleX / 10, scaleY / 10)
        canvas.Transform = transform
        Dim displayText As String
        If persianDigits = True Then
            displayText = Persia.Number.ConvertToPersian(text)
        Else
            displayText = text
        End If
        Dim brush As New SolidBrush(textColor)
        canvas.Clear(Color.Black)
        Try
            canvas.DrawString(displayText, New Font(_fontNames(panel, _currentPage2, _selectedSlot), 16, _fontStyleGrid(panel, _currentPage2, _selectedSlot), GraphicsUnit.Pixel), brush, 0, 0)
        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Plots twelve dot marks at every 30 degrees, starting from the rightmost point of an ellipse
    ''' inscribed in width by height. spread widens each mark in degrees either side, and depth
    ''' thickens it inward in pixels.
    ''' </summary>
    Private Function DrawDotRing(ByVal width As Short, ByVal height As Short, ByVal spread As Short, ByVal depth As Short, ByVal dotColor As Color) As Drawing.Bitmap
        Dim ring As New Bitmap(width, height, Imaging.PixelFormat.Format24bppRgb), x As Integer, y As Integer

        ' The offset advances in 0.2-degree steps. For example, spread 2 gives about 21 samples
        ' from -2 to 2 degrees.
        For angleOffset As Single = -spread To spread Step 0.2
            For inset As Single = 0 To depth
                ' The loop counter is the class field _frameIndex, so after this call it holds
                ' 360, the first value past 330.
                For _frameIndex = 0 To 330 Step 30
                    ' The assignment to an Integer rounds the point. For example, width 100, angle
                    ' 0 and inset 1 give x = 50 + 49 = 99.
                    x = width / 2 + Cos((Math.PI * (_frameIndex + angleOffset)) / 180) * (width / 2 - inset)
                    y = height / 2 + Sin((Math.PI * (_frameIndex + angleOffset)) / 180) * (height / 2 - inset)
                    ' Points on the top or left edge (0) and on the far edge (width or height) are
                    ' dropped. The minus one then maps coordinates 1 through size - 1 onto pixels
                    ' 0 through size - 2.
                    If y > 0 Then
                        If x > 0 Then
                            If y < height Then
                                If x < width Then
                                    ring.SetPixel(x - 1, y - 1, dotColor)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Next angleOffset
        Return ring
    End Function
    ''' <summary>
    ''' Plots minute ticks every 6 degrees from 6 to 360 and skips every multiple of 30, where
    ''' DrawDotRing places its marks, which leaves 48 ticks. Afterwards _frameIndex holds 366.
    ''' </summary>
    Private Function DrawTickRing(ByVal width As Short, ByVal height As Short, ByVal spread As Short, ByVal depth As Short, ByVal tickColor As Color) As Drawing.Bitmap
        Dim ring As New Bitmap(width, height, Imaging.PixelFormat.Format24bppRgb), x As Integer, y As Integer
        For angleOffset As Single = -spread To spread Step 0.2
            For inset As Single = 0 To depth
                For _frameIndex = 6 To 360 Step 6
                    If _frameIndex Mod 30 <> 0 Then
                        x = width / 2 + Cos((Math.PI * (_frameIndex + angleOffset)) / 180) * (width / 2 - inset)
                        y = height / 2 + Sin((Math.PI * (_frameIndex + angleOffset)) / 180) * (height / 2 - inset)
                        ' Only the lower bounds are tested. While inset stays between 0 and the
                        ' half-size, the point cannot go past width or height, so x - 1 and y - 1
                        ' stay inside the bitmap.
                        If y > 0 Then
                            If x > 0 Then
                                ring.SetPixel(x - 1, y - 1, tickColor)
                            End If
                        End If
                    End If
                Next
            Next
        Next angleOffset
        Return ring
    End Function
    ''' <summary>
    ''' Draws a single line from the centre of a (width + 1) by (height + 1) bitmap, rotated
    ''' clockwise by position times 6 degrees. Position 0 points up and 15 points right, so 0 to 59
    ''' covers a full turn.
    ''' </summary>
    Private Function DrawHourHand(ByVal width As Short, ByVal height As Short, ByVal thickness As Short, ByVal length As Short, ByVal offset As Short, ByVal handColor As Color, ByVal position As System.Byte) As Drawing.Bitmap
        Dim result As New Bitmap(width + 1, height + 1, Imaging.PixelFormat.Format24bppRgb)
        Dim canvas As Graphics = Graphics.FromImage(result)
        canvas.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim bounds As New Rectangle(0, 0, 50, 50)
        Dim handPen As New Pen(handColor)
        canvas.ResetTransform()
        ' The scale is applied to points first, then the appended rotation, then the appended move
        ' to the centre. The world scale also halves the default 1-pixel pen.
        canvas.ScaleTransform(0.5, 0.5)
        canvas.RotateTransform(position * 6, MatrixOrder.Append)
        canvas.TranslateTransform(width / 2.0, height / 2.0, MatrixOrder.Append)
        ' reach is half the diagonal. For a 100 by 100 face that is about 70.7, which at scale 0.5
        ' gives a hand about 35.4 pixels long.
        Dim reach As Single = Math.Sqrt((width / 2.0) ^ 2 + (height / 2.0) ^ 2)
        reach = reach
        canvas.DrawLine(handPen, 0, -reach, 0, 0)
        Return result
    End Function
    ''' <summary>
    ''' Same construction as DrawHourHand, but at scale 2 with reach divided by 4. For a 100 by 100
    ''' face the hand is about 35.4 pixels long and the pen about 2 pixels wide.
    ''' </summary>
    Private Function DrawMinuteHand(ByVal width As Short, ByVal height As Short, ByVal thickness As Short, ByVal length As Short, ByVal offset As Short, ByVal handColor As Color, ByVal position As System.Byte) As Drawing.Bitmap
        Dim result As New Bitmap(width + 1, height + 1, Imaging.PixelFormat.Format24bppRgb)
        Dim canvas As Graphics = Graphics.FromImage(result)
        canvas.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim bounds As New Rectangle(0, 0, 50, 50)
        Dim handPen As New Pen(handColor)
        canvas.ResetTransform()
        canvas.ScaleTransform(2, 2)
        canvas.RotateTransform(position * 6, MatrixOrder.Append)
        canvas.TranslateTransform(width / 2.0, height / 2.0, MatrixOrder.Append)
        Dim reach As Single = Math.Sqrt((width / 2.0) ^ 2 + (height / 2.0) ^ 2)
        reach = reach / 4
        canvas.DrawLine(handPen, 0, -reach, 0, 0)
        Return result
    End Function
    ''' <summary>
    ''' Same construction, at scale 2.5 with reach divided by 6. For a 100 by 100 face the hand is
    ''' about 29.5 pixels long and the pen 2.5 pixels wide.
    ''' </summary>
    Private Function DrawSecondHand(ByVal width As Short, ByVal height As Short, ByVal thickness As Short, ByVal length As Short, ByVal offset As Short, ByVal handColor As Color, ByVal position As System.Byte) As Drawing.Bitmap
        Dim result As New Bitmap(width + 1, height + 1, Imaging.PixelFormat.Format24bppRgb)
        Dim canvas As Graphics = Graphics.FromImage(result)
        canvas.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim bounds As New Rectangle(0, 0, 50, 50)
        Dim handPen As New Pen(handColor)
        canvas.ResetTransform()
        canvas.ScaleTransform(2.5F, 2.5F)
        canvas.RotateTransform(position * 6, MatrixOrder.Append)
        canvas.TranslateTransform(width / 2.0, height / 2.0, MatrixOrder.Append)
        Dim reach As Single = Math.Sqrt((width / 2.0) ^ 2 + (height / 2.0) ^ 2)
        reach = reach / 6
        canvas.DrawLine(handPen, 0, -reach, 0, 0)
        Return result
    End Function
    ''' <summary>
    ''' Click does nothing; the colour is taken on MouseDown.
    ''' </summary>
    Private Sub IgnoreEventOne(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThumbnailPictureBox.Click
    End Sub

    ''' <summary>
    ''' Takes the colour under the mouse in the thumbnail image and stores it in _colorGrid01 for
    ''' the current panel, page and slot.
    ''' </summary>
    Private Sub PickSampleColorOne(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailPictureBox.MouseDown
        Dim sample As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        ' The mouse coordinates are used directly as image pixels, so the image must be shown at
        ' full size from the top-left corner. A point outside the image makes GetPixel throw.
        sample = ThumbnailPictureBox.Image
        _colorGrid01(panel, _currentPage2, _selectedSlot) = sample.GetPixel(e.X, e.Y)
        ' Enabling the timer lets the refresh redraw with the new colour.
        RefreshTimer2.Enabled = True
    End Sub

    Private Sub IgnoreEventTwo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorPictureBox.Click
    End Sub

    Private Sub PickSampleColorTwo(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ColorPictureBox.MouseDown
        Dim sample As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        sample = ColorPictureBox.Image
        ' Stores the sampled colour in _outlineColors.
        _outlineColors(panel, _currentPage2, _selectedSlot) = sample.GetPixel(e.X, e.Y)
        RefreshTimer2.Enabled = True
    End Sub

    Private Sub IgnoreEventThree(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IconPictureBox.Click
    End Sub

    Private Sub PickSampleColorThree(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles IconPictureBox.MouseDown
        Dim sample As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        sample = IconPictureBox.Image
        ' Stores the sampled colour in _colorGrid03.
        _colorGrid03(panel, _currentPage2, _selectedSlot) = sample.GetPixel(e.X, e.Y)
        RefreshTimer2.Enabled = True
    End Sub

    Private Sub IgnoreEventFour(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogoPictureBox.Click
    End Sub

    Private Sub PickSampleColorFour(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LogoPictureBox.MouseDown
        Dim sample As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        sample = LogoPictureBox.Image
        _colorGrid04(panel, _currentPage2, _selectedSlot) = sample.GetPixel(e.X, e.Y)
        RefreshTimer2.Enabled = True
    End Sub

    Private Sub IgnoreEventFive(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewPictureBox.Click
    End Sub

    Private Sub PickSampleColorFive(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PreviewPictureBox.MouseDown
        Dim sample As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        sample = PreviewPictureBox.Image
        ' Stores the sampled colour in _accentColors, the same entry ChooseColorOne sets.
        _accentColors(panel, _currentPage2, _selectedSlot) = sample.GetPixel(e.X, e.Y)
        RefreshTimer2.Enabled = True
    End Sub

    Private Sub IgnoreEventSix(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwatchFour.Click
    End Sub

    Private Sub PickSampleColorSix(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SwatchFour.MouseDown
        Dim sample As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        sample = SwatchFour.Image
        ' Stores the sampled colour in _colorGrid09, the same entry ChooseColorTwo sets.
        _colorGrid09(panel, _currentPage2, _selectedSlot) = sample.GetPixel(e.X, e.Y)
        RefreshTimer2.Enabled = True
    End Sub

    Private Sub IgnoreEventSeven(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwatchTwo.Click
    End Sub

    Private Sub PickSampleColorSeven(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SwatchTwo.MouseDown
        Dim sample As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        sample = SwatchTwo.Image
        _colorGrid05(panel, _currentPage2, _selectedSlot) = sample.GetPixel(e.X, e.Y)
        RefreshTimer2.Enabled = True
    End Sub

    Private Sub IgnoreEventEight(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwatchThree.Click
    End Sub

    Private Sub PickSampleColorEight(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SwatchThree.MouseDown
        Dim sample As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        sample = SwatchThree.Image
        _colorGrid06(panel, _currentPage2, _selectedSlot) = sample.GetPixel(e.X, e.Y)
        RefreshTimer2.Enabled = True
    End Sub

    Private Sub IgnoreEventNine(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwatchOne.Click
    End Sub

    Private Sub PickSampleColorNine(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SwatchOne.MouseDown
        Dim sample As New Bitmap(192, 24, PixelFormat.Format24bppRgb)
        sample = SwatchOne.Image
        _fillColors(panel, _currentPage2, _selectedSlot) = sample.GetPixel(e.X, e.Y)
        RefreshTimer2.Enabled = True
    End Sub

    Private Sub ChooseColorOne(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        ' The colour is stored only when the dialog returns OK.
        If ForegroundColorDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then _accentColors(panel, _currentPage2, _selectedSlot) = ForegroundColorDialog.Color
        ' The timer takes the form's own Enabled state, so a refresh is requested even after
        ' Cancel.
        RefreshTimer2.Enabled = Enabled
    End Sub


    Private Sub ChooseColorTwo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DismissButton.Click
        ' Sets _colorGrid09, the entry also sampled from SwatchFour, and only on OK.
        If BackgroundColorDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then _colorGrid09(panel, _currentPage2, _selectedSlot) = BackgroundColorDialog.Color
        RefreshTimer2.Enabled = Enabled
    End Sub

#Region "setting"
    Private Sub SetHandLength(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthNumeric2.ValueChanged
        ' Convert.ToInt16 rounds the decimal to the nearest even value, so 2.5 becomes 2, and it
        ' throws OverflowException outside -32768 to 32767. The Int16 handlers below follow the
        ' same rule.
        _handLength(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(WidthNumeric2.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetDotsOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowBordersCheckBox.CheckedChanged
        _boolGrid05(panel, _currentPage2, _selectedSlot) = ShowBordersCheckBox.Checked
        RefreshTimer2.Enabled = Enabled
    End Sub
    ''' <summary>
    ''' Besides storing the flag, the handler enables SettingsGroupBox exactly when the box is
    ''' checked, so its controls can be edited only while the option is on.
    ''' </summary>
    Private Sub SetBorderOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowGridCheckBox.CheckedChanged
        _boolGrid09(panel, _currentPage2, _selectedSlot) = ShowGridCheckBox.Checked
        If _boolGrid09(panel, _currentPage2, _selectedSlot) = True Then
            SettingsGroupBox.Enabled = True
        Else
            SettingsGroupBox.Enabled = False
        End If
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetShowLabelsOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupCheckBox.CheckedChanged
        _boolGrid03(panel, _currentPage2, _selectedSlot) = BackupCheckBox.Checked
        RefreshTimer2.Enabled = Enabled
    End Sub
    ''' <summary>
    ''' FooterGroupBox is enabled exactly when the flag is set.
    ''' </summary>
    Private Sub SetMarkHandsOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableCheckBox.CheckedChanged
        _boolGrid02(panel, _currentPage2, _selectedSlot) = EnableCheckBox.Checked
        If _boolGrid02(panel, _currentPage2, _selectedSlot) = True Then
            FooterGroupBox.Enabled = True
        Else
            FooterGroupBox.Enabled = False
        End If
        RefreshTimer2.Enabled = Enabled
    End Sub
    ''' <summary>
    ''' Exactly one of the two combo boxes is visible: EncodingComboBox when checked, StyleComboBox
    ''' otherwise.
    ''' </summary>
    Private Sub SetSecondHandOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerifyCheckBox.CheckedChanged
        _boolGrid04(panel, _currentPage2, _selectedSlot) = VerifyCheckBox.Checked
        If _boolGrid04(panel, _currentPage2, _selectedSlot) = True Then
            StyleComboBox.Visible = False
            EncodingComboBox.Visible = True
        Else
            StyleComboBox.Visible = True
            EncodingComboBox.Visible = False
        End If
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetExtraGuidesOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompressCheckBox.CheckedChanged
        _boolGrid08(panel, _currentPage2, _selectedSlot) = CompressCheckBox.Checked
        If _boolGrid08(panel, _currentPage2, _selectedSlot) = True Then
            OutputGroupBox.Enabled = True
        Else
            OutputGroupBox.Enabled = False
        End If
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetFrameOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmCheckBox.CheckedChanged
        _boolGrid06(panel, _currentPage2, _selectedSlot) = ConfirmCheckBox.Checked
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetNumbersOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoSaveCheckBox.CheckedChanged
        _boolGrid10(panel, _currentPage2, _selectedSlot) = AutoSaveCheckBox.Checked
        If _boolGrid10(panel, _currentPage2, _selectedSlot) = True Then
            CountGroupBox.Enabled = True
        Else
            CountGroupBox.Enabled = False
        End If
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetCaptionA(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatComboBox.SelectedIndexChanged
        _captionA(panel, _currentPage2, _selectedSlot) = FormatComboBox.Text
        RefreshTimer2.Enabled = Enabled
    End Sub
    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, so the entry also returns to False
    ''' when the radio is cleared.
    ''' </summary>
    Private Sub SetShadowOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecondaryRadio.CheckedChanged
        _boolGrid13(panel, _currentPage2, _selectedSlot) = SecondaryRadio.Checked
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetGlowOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrimaryRadio.CheckedChanged
        _boolGrid14(panel, _currentPage2, _selectedSlot) = PrimaryRadio.Checked
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetHandWidth(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DepthNumeric.ValueChanged
        _handWidth(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(DepthNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetHandOffset(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountNumeric.ValueChanged
        _handOffset(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(CountNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetHandTilt(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeightNumeric2.ValueChanged
        _handTilt(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(HeightNumeric2.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetCaptionB(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileComboBox.SelectedIndexChanged
        _captionB(panel, _currentPage2, _selectedSlot) = ProfileComboBox.Text
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetTickLength(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScaleNumeric.ValueChanged
        ' Writes _labelShift, whatever the handler name says.
        _labelShift(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(ScaleNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetTickCount(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupCountNumeric.ValueChanged
        ' The count value goes into _anchorX2.
        _anchorX2(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(BackupCountNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetTickOffset(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThreadsNumeric.ValueChanged
        _advanceX(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(ThreadsNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetCaptionC(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeComboBox.SelectedIndexChanged
        _captionC(panel, _currentPage2, _selectedSlot) = ModeComboBox.Text
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetTickWidth(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffsetYNumeric.ValueChanged
        _anchorY2(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(OffsetYNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetNumberSize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeightNumeric.ValueChanged
        _glyphWidth(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(HeightNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetNumberOffset(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthNumeric.ValueChanged
        _advanceY(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(WidthNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetNumberSpacing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffsetXNumeric.ValueChanged
        _glyphHeight(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(OffsetXNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    ''' <summary>
    ''' Only requests a refresh; the selection itself is not stored here.
    ''' </summary>
    Private Sub RefreshEnabledState(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EncodingComboBox.SelectedIndexChanged
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetDotSize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetryNumeric.ValueChanged
        _dotSize(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(RetryNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetDotCount(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeoutNumeric.ValueChanged
        _dotCount(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(TimeoutNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetOutlineOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportRadio.CheckedChanged
        _boolGrid15(panel, _currentPage2, _selectedSlot) = ImportRadio.Checked
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetFrameOnAlt(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportRadio.CheckedChanged
        _boolGrid16(panel, _currentPage2, _selectedSlot) = ExportRadio.Checked
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetFontSize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffsetNumeric.ValueChanged
        _fontSize(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(OffsetNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub SetFontSpacing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimitNumeric.ValueChanged
        _fontSpacing(panel, _currentPage2, _selectedSlot) = Convert.ToInt16(LimitNumeric.Value)
        RefreshTimer2.Enabled = Enabled
    End Sub
    Private Sub IgnoreEventTen(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
#End Region
    ''' <summary>
    ''' Runs only for slots whose kind is 1.
    ''' </summary>
    Private Sub ApplyAndLaunchPreview(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton2.Click
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            ' Shows the list page group in place of the preview and transfer groups.
            RefreshTimer.Enabled = True
            ListPageGroupBox.Visible = True
            PreviewGroupBox.Visible = False
            TransferGroupBox.Visible = False
            ' The animation size is the slot's unscaled extent, so it matches the bitmap
            ' RenderTextBitmapBySlot builds for the same slot. For example, left 20 and right 120
            ' give width 100.
            _animWidths(panel) = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
            _animHeights(panel) = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)
            _lastSlot(panel) = _selectedSlot
            ' These assignments change the settings only in memory. They are written to disk by
            ' the Save call, which runs only after the file dialog returns OK.
            WindowsApplication1.Settings1.Default.AnimationWidth = _animWidths(panel)
            WindowsApplication1.Settings1.Default.AnimationHeight = _animHeights(panel)
            WindowsApplication1.Settings1.Default.naheye = _lastSlot(panel)
            WindowsApplication1.Settings1.Default.ProgramType = _lastGroup(panel)
            WindowsApplication1.Settings1.Default.colort = _colorTones(panel)
            WindowsApplication1.Settings1.Default.panel = panel
            Try
                ' The filter comes from SettingKeys.bem, and its content is not spelled out here.
                FontFileDialog.Filter = SettingKeys.bem("LHY" & ChrW(31) & "YVSZLC" & ChrW(21) & ChrW(17) & "LHY")
            Catch ex As ArgumentException
                ' The hidden filter is no filter string here: the dialog then lists every file.
            End Try
            ' On Cancel nothing is saved, AnimationTimer is not paused and PreviewForm does not
            ' open.
            If FontFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                _filePaths(panel) = FontFileDialog.FileName
                WindowsApplication1.Settings1.Default.FileName = FontFileDialog.FileName
                WindowsApplication1.Settings1.Default.Save()
                ' The animation is paused while the modal preview is open and resumed only after
                ' it closes and ScanSavedFiles has run.
                AnimationTimer.Enabled = False
                Try
                    Dim preview As New PreviewForm
                    preview.ShowDialog()
                Catch ex As Exception
                    MessageBox.Show("قالب فایل اینترنتی یافت نشد.", "خطا!", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End Try
                ' Saved files are scanned again after the preview closes, before the animation
                ' resumes.
                ScanSavedFiles()
                AnimationTimer.Enabled = True
            End If
        End If
    End Sub
End Class
