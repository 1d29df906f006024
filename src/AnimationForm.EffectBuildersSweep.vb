' Finds, by rendering trial frames, the offset at which the warped text first reaches an edge of
' the animation canvas, once for each of three directions. Each method moves a position in from
' far outside the frame in coarse steps. On every pass it redraws the text into _sourceBitmap with
' a rotate, scale and translate matrix, maps that frame onto _canvasBitmap through a three-point
' parallelogram, and scans one edge row or column of the locked 24bpp pixels. On the first hit it
' backs off and continues one pixel at a time, stopping at the second hit or at a bound, and
' stores the position in a field instead of returning it. SweepTopToBottom stops at _bottomLimit
' and SweepBottomToTop stops at _lastPositionDownward, so each uses the other's last stored result
' as its limit.
Imports Persia.Number
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Partial Public NotInheritable Class AnimationForm
    Inherits Form

    ''' <summary>
    ''' Horizontal search: the x translation starts at -16000 and rises by 40 until column 0 of the
    ''' canvas shows a drawn pixel, then backs off 100 and repeats with step 1. For example, a first
    ''' hit at -2000 restarts at -2100 and then tests -2099, -2098 and so on. With no hit, the loop
    ''' ends at the first value not below _imageRightEdge, and that value is stored. The Object
    ''' result is never assigned, so callers get Nothing.
    ''' </summary>
    Public Function SweepLeftToRight() As Object
        Dim Step_Renamed As Short = 40
        Dim NewItem As Integer
        ' CurrentStep doubles as the phase flag: while it equals Step_Renamed the search is
        ' coarse, and setting it to 1 marks the fine phase, so the next hit ends the search.
        Dim CurrentStep As Integer = Step_Renamed
        Dim bottom As Integer = -16000
        Dim Walk As Integer
        Dim Loopy As Integer
        Dim SolidBrush As Drawing.SolidBrush
        Dim Font As Drawing.Font
        Dim MG As Drawing.Graphics
        Dim G As Drawing.Graphics
        Dim TmpP() As Drawing.Point
        Dim transMatrix As Drawing2D.Matrix
        Dim P As Drawing.Point
        Dim Ptr As IntPtr
        Dim Format As PixelFormat
        Dim R As Rectangle
        Dim OrigBmpData As BitmapData
        Dim bytes As Integer
        Dim Buffer() As Byte
        Dim TmpRect As Rectangle
        Dim PrevBottom As Integer
        Dim Text As String
        Dim ScaleFine As Single
        Dim Scale As Single
        Dim P1 As Drawing.Point
        Dim tgd As Drawing.GraphicsUnit
        Dim P2 As Drawing.Point
        Dim P3 As Drawing.Point
        Dim loc As Single
        Dim ex As Exception
        NewItem = 1
        ' Both spinner values are read as tenths: a value of 10 gives a scale factor of 1.0 in the
        ' matrix below, and they also size the centring offsets ScaleFine and Scale.
        _scaleY = CSng(ValueSpinner01.Value)
        _baseSpeed = CSng(ValueSpinner02.Value)
        ' The autosave timer is switched off here and is not turned back on by any of these three
        ' methods.
        AutoSaveTimer.Enabled = False
        Dim Started As Boolean = False
        Do While True
            If bottom < _imageRightEdge Then
                bottom = bottom + CurrentStep
            Else
                Exit Do
            End If

            ' Only bitmaps built by an earlier pass of this loop are disposed here; the first pass
            ' overwrites the fields as they were, and the last pass's pair stays in the fields
            ' after the loop ends.
            If Started Then
                _sourceBitmap.Dispose()
                _canvasBitmap.Dispose()
            End If
            Started = True
            _sourceBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
            G = Graphics.FromImage(_sourceBitmap)
            transMatrix = New Drawing2D.Matrix
            ' ScaleFine and Scale shift the text left and up by a fraction of its scaled size; for
            ' example, _textWidth 140 with spinner 10 gives 140 / 2.8 * 1.0 = 50 pixels.
            loc = CSng(_textWidth / 2.8 * (_baseSpeed / 10))
            ScaleFine = CSng(loc)

            loc = CSng(_textHeight / 2.6 * (_scaleY / 10))
            Scale = CSng(loc)

            ' Translate is appended and the later Scale and RotateAt are prepended, so each glyph
            ' point is rotated first, then scaled, then moved by this offset in unscaled pixels;
            ' here only the x offset follows the search position.
            transMatrix.Translate(bottom - ScaleFine, 0 - _endPosition - Scale, Drawing2D.MatrixOrder.Append)
            transMatrix.Scale(_baseSpeed / 10, _scaleY / 10)
            Dim LastText As Integer
            Font = _textFont
            LastText = TextRenderer.MeasureText(SearchTextBox.Text, Font).Width
            ' The rotation pivot x comes from the measured text width L and the bitmap width: for
            ' width 300 and L = 30, 300 + 88 + 114.4 = 502.4, minus 301 gives 201.4, and divided
            ' by 18.5 gives about 10.89.
            _textCenterX = CSng(_sourceBitmap.Width + LastText / 3 * 8.8 - (-(LastText / 3 * 88 / 10 * 1.3)))
            _textCenterX = _textCenterX - 301
            _textCenterX = CSng(_textCenterX / 18.5)

            _textCenterY = Scale
            ' NewItem is fixed at 1, so index 1 of _indexValues, _derivatives and _offsetY2 is
            ' always used; the angle is in degrees about the point (pivot, 6.5).
            transMatrix.RotateAt(Me._indexValues(NewItem), New Drawing.PointF(_textCenterX, 6.5F))
            G.Transform = transMatrix

            ' When EnableCheckBox is ticked the drawn text goes through ConvertToPersian, while
            ' the width measured above is always taken from the raw SearchTextBox text with
            ' _textFont.
            If Me.EnableCheckBox.Checked = True Then
                Text = ConvertToPersian(SearchTextBox.Text)
            Else
                Text = SearchTextBox.Text
            End If

            SolidBrush = New Drawing.SolidBrush(ColorPicker.Color)
            G.Clear(Me._backColor)
            ' Any exception from building the font or drawing is swallowed, which leaves that
            ' pass's frame holding only the cleared background.
            Try

                Using DrawFont As New Drawing.Font(LanguageComboBox.Text, 10, Me._fontStyle, Drawing.GraphicsUnit.Pixel)
                    G.DrawString(Text, DrawFont, SolidBrush, 0, 0)
                End Using
            Catch ex
            End Try
            G.Dispose()
            SolidBrush.Dispose()
            transMatrix.Dispose()
            _canvasBitmap = New Drawing.Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
            MG = Graphics.FromImage(_canvasBitmap)
            MG.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            P = New Drawing.Point(0, 0)
            ' These are the destination upper-left, upper-right and lower-left corners for
            ' DrawImage. The whole source frame is warped into a parallelogram shifted by
            ' _derivatives(1) and _offsetY2(1), and WidthInput and OffsetInput place the two far
            ' corners.
            P1 = New Point(CType(Me._derivatives(NewItem), Single), CType(Me._offsetY2(NewItem), Single))
            P2 = New Point(CType(WindowsApplication1.Settings1.Default.AnimationWidth + Me._derivatives(NewItem), Single), CType(CSng(WidthInput.Value) - Me._offsetY2(NewItem), Single))
            P3 = New Point(CType(CSng(OffsetInput.Value) - Me._derivatives(NewItem), Single), CType(WindowsApplication1.Settings1.Default.AnimationHeight + Me._offsetY2(NewItem), Single))
            TmpP = New Drawing.Point() {P1, P2, P3}

            TmpRect = New Rectangle(0, 0, WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            tgd = Drawing.GraphicsUnit.Pixel
            MG.DrawImage(_sourceBitmap, TmpP, TmpRect, tgd)
            Format = PixelFormat.Format24bppRgb
            R = New Rectangle(0, 0, _canvasBitmap.Width, _canvasBitmap.Height)
            ' In 24bpp the locked bytes run blue, green, red per pixel, which is why offsets +0,
            ' +1 and +2 of each pixel are tested below.
            OrigBmpData = _canvasBitmap.LockBits(R, ImageLockMode.ReadWrite, Format)
            Ptr = OrigBmpData.Scan0
            ' Width Mod 4 equals the padding a 24bpp row needs to reach a multiple of four bytes,
            ' so this is stride times height; for example, width 101 gives 303 + 1 = 304 bytes per
            ' row.
            bytes = (((_canvasBitmap.Width * _canvasBitmap.Height) * 3) + ((_canvasBitmap.Width Mod 4) * _canvasBitmap.Height))
            ReDim Buffer(bytes - 1)
            Marshal.Copy(Ptr, Buffer, 0, bytes)
            Marshal.Copy(Buffer, 0, Ptr, bytes)
            _canvasBitmap.UnlockBits(OrigBmpData)
            Dim W As Integer
            ' W is that same padded row stride, so row r starts at byte W * r in Buffer.
            W = (_canvasBitmap.Width Mod 4) + (_canvasBitmap.Width * 3)
            Dim limit As Integer
            limit = _canvasBitmap.Height - 1
            MG.Dispose()
            Walk = 0
            ' Walk stays 0, so only column 0 is examined, over rows 0 to Height - 2.
            For Loopy = 0 To limit - 1
                PrevBottom = W * Loopy
                Dim CurrentBottom As Integer
                CurrentBottom = Walk + PrevBottom
                ' A pixel counts as a hit when any of its three colour bytes is non-zero, so any
                ' pixel other than pure black triggers it.
                If Buffer(CurrentBottom + 2) > 0 Or _
                    Buffer(CurrentBottom + 1) Or _
                    Buffer(CurrentBottom + 0) Then
                    ' The back-off of 100 is larger than the coarse step of 40, so the fine phase
                    ' restarts before the previous miss. Exit For goes straight to the next Do
                    ' pass.
                    If CurrentStep = Step_Renamed Then
                        bottom = bottom - 100
                        CurrentStep = 1
                        Exit For
                    Else
                        ' A hit during the fine phase ends the whole search at the current
                        ' position.
                        Exit Do
                    End If

                End If
            Next
        Loop
        ' The position that produced the second hit, or the bound if there was none, is published
        ' for later use.
        _bottomValue = bottom
    End Function
    ''' <summary>
    ''' Downward search: the y offset is -bottom - Scale, so bottom 10000 puts the text far above
    ''' the frame, and each pass lowers it by 10 while bottom stays above _bottomLimit. The first
    ''' non-black pixel in the top row steps it back up by 20 and switches to one-pixel steps; the
    ''' next hit stores bottom in _lastPositionDownward. The x offset stays at _baseX - ScaleFine.
    ''' </summary>
    Public Function SweepTopToBottom() As Object
        Dim Step_Renamed As Short = 10
        Dim NewItem As Integer
        Dim CurrentStep As Integer = Step_Renamed
        Dim bottom As Integer = 10000
        Dim Walk As Integer
        Dim Loopy As Integer
        Dim SolidBrush As Drawing.SolidBrush
        Dim Font As Drawing.Font
        Dim MG As Drawing.Graphics
        Dim G As Drawing.Graphics
        Dim TmpP() As Drawing.Point
        Dim transMatrix As Drawing2D.Matrix
        Dim P As Drawing.Point
        Dim Ptr As IntPtr
        Dim Format As PixelFormat
        Dim R As Rectangle
        Dim OrigBmpData As BitmapData
        Dim bytes As Integer
        Dim Buffer() As Byte
        Dim TmpRect As Rectangle
        Dim PrevBottom As Integer
        Dim Text As String
        Dim ScaleFine As Single
        Dim Scale As Single
        Dim P1 As Drawing.Point
        Dim tgd As Drawing.GraphicsUnit
        Dim P2 As Drawing.Point
        Dim P3 As Drawing.Point
        Dim loc As Single
        Dim ex As Exception
        NewItem = 1
        _scaleY = CSng(ValueSpinner01.Value)
        _baseSpeed = CSng(ValueSpinner02.Value)
        AutoSaveTimer.Enabled = False
        Dim Started As Boolean = False
        Do While True
            ' _bottomLimit is written by SweepBottomToTop, so its last stored value bounds this
            ' search; with no hit, bottom ends at the first value not above it.
            If bottom > _bottomLimit Then
                bottom = bottom - CurrentStep
            Else
                Exit Do
            End If

            If Started Then
                _sourceBitmap.Dispose()
                _canvasBitmap.Dispose()
            End If
            Started = True
            _sourceBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
            G = Graphics.FromImage(_sourceBitmap)
            transMatrix = New Drawing2D.Matrix
            loc = CSng(_textWidth / 2.8 * (_baseSpeed / 10))
            ScaleFine = CSng(loc)

            loc = CSng(_textHeight / 2.6 * (_scaleY / 10))
            Scale = CSng(loc)

            ' Unlike the horizontal sweep, the search position drives the y translation here, and
            ' x is fixed by _baseX.
            transMatrix.Translate(_baseX - ScaleFine, 0 - bottom - Scale, Drawing2D.MatrixOrder.Append)
            transMatrix.Scale(_baseSpeed / 10, _scaleY / 10)
            Dim LastText As Integer
            Font = _textFont
            LastText = TextRenderer.MeasureText(SearchTextBox.Text, Font).Width
            ' _textCenterX and _textCenterY are fields, so the values from the last pass remain
            ' set after the method returns.
            _textCenterX = CSng(_sourceBitmap.Width + LastText / 3 * 8.8 - (-(LastText / 3 * 88 / 10 * 1.3)))
            _textCenterX = _textCenterX - 301
            _textCenterX = CSng(_textCenterX / 18.5)

            _textCenterY = Scale
            transMatrix.RotateAt(Me._indexValues(NewItem), New Drawing.PointF(_textCenterX, 6.5F))
            G.Transform = transMatrix

            If Me.EnableCheckBox.Checked = True Then
                Text = ConvertToPersian(SearchTextBox.Text)
            Else
                Text = SearchTextBox.Text
            End If

            SolidBrush = New Drawing.SolidBrush(ColorPicker.Color)
            G.Clear(Me._backColor)
            Try

                Using DrawFont As New Drawing.Font(LanguageComboBox.Text, 10, Me._fontStyle, Drawing.GraphicsUnit.Pixel)
                    G.DrawString(Text, DrawFont, SolidBrush, 0, 0)
                End Using
            Catch ex
            End Try
            G.Dispose()
            SolidBrush.Dispose()
            transMatrix.Dispose()
            _canvasBitmap = New Drawing.Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
            MG = Graphics.FromImage(_canvasBitmap)
            MG.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            P = New Drawing.Point(0, 0)
            P1 = New Point(CType(Me._derivatives(NewItem), Single), CType(Me._offsetY2(NewItem), Single))
            P2 = New Point(CType(WindowsApplication1.Settings1.Default.AnimationWidth + Me._derivatives(NewItem), Single), CType(CSng(WidthInput.Value) - Me._offsetY2(NewItem), Single))
            P3 = New Point(CType(CSng(OffsetInput.Value) - Me._derivatives(NewItem), Single), CType(WindowsApplication1.Settings1.Default.AnimationHeight + Me._offsetY2(NewItem), Single))
            TmpP = New Drawing.Point() {P1, P2, P3}

            TmpRect = New Rectangle(0, 0, WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            tgd = Drawing.GraphicsUnit.Pixel
            ' The canvas is rebuilt from the new source on every pass, so the scan only ever sees
            ' the current position.
            MG.DrawImage(_sourceBitmap, TmpP, TmpRect, tgd)
            Format = PixelFormat.Format24bppRgb
            R = New Rectangle(0, 0, _canvasBitmap.Width, _canvasBitmap.Height)
            OrigBmpData = _canvasBitmap.LockBits(R, ImageLockMode.ReadWrite, Format)
            Ptr = OrigBmpData.Scan0
            bytes = (((_canvasBitmap.Width * _canvasBitmap.Height) * 3) + ((_canvasBitmap.Width Mod 4) * _canvasBitmap.Height))
            ReDim Buffer(bytes - 1)
            Marshal.Copy(Ptr, Buffer, 0, bytes)
            Marshal.Copy(Buffer, 0, Ptr, bytes)
            _canvasBitmap.UnlockBits(OrigBmpData)
            Dim W As Integer
            W = (_canvasBitmap.Width Mod 4) + (_canvasBitmap.Width * 3)
            Dim limit As Integer
            limit = _canvasBitmap.Height - 1
            MG.Dispose()
            ' Only row 0 is scanned. Walk advances one pixel (3 bytes) at a time up to byte W - 6;
            ' for width 100 (W = 300) it stops at byte 294, so pixels 0 to 98 are checked, and the
            ' last pixel and any padding are not.
            Loopy = 0
            PrevBottom = W * Loopy
            For Walk = 0 To W - 6 Step 3
                Dim CurrentBottom As Integer
                CurrentBottom = Walk + PrevBottom
                If Buffer(CurrentBottom + 2) > 0 Or _
                    Buffer(CurrentBottom + 1) Or _
                    Buffer(CurrentBottom + 0) Then
                    If CurrentStep = Step_Renamed Then
                        ' Adding 20 moves the text back up two coarse steps before the fine phase
                        ' lowers it again by 1 per pass.
                        bottom = bottom + 20
                        CurrentStep = 1
                        Exit For
                    Else
                        Exit Do
                    End If

                End If
            Next
        Loop
        ' SweepBottomToTop reads this value as its upper bound.
        _lastPositionDownward = bottom
    End Function
    ''' <summary>
    ''' Upward search: bottom starts at -10000, which puts the text far below the frame, and rises
    ''' by 10 per pass while it stays below _lastPositionDownward, the result of SweepTopToBottom.
    ''' The first non-black pixel in the bottom row backs it off by 20 and switches to one-pixel
    ''' steps. The next hit is stored in _bottomLimit, which SweepTopToBottom in turn uses as its
    ''' lower bound.
    ''' </summary>
    Public Function SweepBottomToTop() As Object
        Dim Step_Renamed As Short = 10
        Dim NewItem As Integer
        Dim CurrentStep As Integer = Step_Renamed
        Dim bottom As Integer = -10000
        Dim Walk As Integer
        Dim Loopy As Integer
        Dim SolidBrush As Drawing.SolidBrush
        Dim Font As Drawing.Font
        Dim MG As Drawing.Graphics
        Dim G As Drawing.Graphics
        Dim TmpP() As Drawing.Point
        Dim transMatrix As Drawing2D.Matrix
        Dim P As Drawing.Point
        Dim Ptr As IntPtr
        Dim Format As PixelFormat
        Dim R As Rectangle
        Dim OrigBmpData As BitmapData
        Dim bytes As Integer
        Dim Buffer() As Byte
        Dim TmpRect As Rectangle
        Dim PrevBottom As Integer
        Dim Text As String
        Dim ScaleFine As Single
        Dim Scale As Single
        Dim P1 As Drawing.Point
        Dim tgd As Drawing.GraphicsUnit
        Dim P2 As Drawing.Point
        Dim P3 As Drawing.Point
        Dim loc As Single
        Dim ex As Exception
        NewItem = 1
        _scaleY = CSng(ValueSpinner01.Value)
        _baseSpeed = CSng(ValueSpinner02.Value)
        AutoSaveTimer.Enabled = False
        Dim Started As Boolean = False
        Do While True
            ' With no hit, the loop ends at the first bottom not below _lastPositionDownward, and
            ' that value becomes _bottomLimit.
            If bottom < _lastPositionDownward Then
                bottom = bottom + CurrentStep
            Else
                Exit Do
            End If

            If Started Then
                _sourceBitmap.Dispose()
                _canvasBitmap.Dispose()
            End If
            Started = True
            _sourceBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
            G = Graphics.FromImage(_sourceBitmap)
            transMatrix = New Drawing2D.Matrix
            loc = CSng(_textWidth / 2.8 * (_baseSpeed / 10))
            ScaleFine = CSng(loc)

            loc = CSng(_textHeight / 2.6 * (_scaleY / 10))
            Scale = CSng(loc)

            ' Larger bottom values give a smaller y offset, so each pass raises the text by the
            ' current step.
            transMatrix.Translate(_baseX - ScaleFine, 0 - bottom - Scale, Drawing2D.MatrixOrder.Append)
            transMatrix.Scale(_baseSpeed / 10, _scaleY / 10)
            Dim LastText As Integer
            Font = _textFont
            LastText = TextRenderer.MeasureText(SearchTextBox.Text, Font).Width
            _textCenterX = CSng(_sourceBitmap.Width + LastText / 3 * 8.8 - (-(LastText / 3 * 88 / 10 * 1.3)))
            _textCenterX = _textCenterX - 301
            _textCenterX = CSng(_textCenterX / 18.5)

            _textCenterY = Scale
            ' Rotation, scaling and the warp below are the same as in the other two sweeps, so all
            ' three results are measured against the same rendered shape.
            transMatrix.RotateAt(Me._indexValues(NewItem), New Drawing.PointF(_textCenterX, 6.5F))
            G.Transform = transMatrix

            If Me.EnableCheckBox.Checked = True Then
                Text = ConvertToPersian(SearchTextBox.Text)
            Else
                Text = SearchTextBox.Text
            End If

            SolidBrush = New Drawing.SolidBrush(ColorPicker.Color)
            G.Clear(Me._backColor)
            Try

                Using DrawFont As New Drawing.Font(LanguageComboBox.Text, 10, Me._fontStyle, Drawing.GraphicsUnit.Pixel)
                    G.DrawString(Text, DrawFont, SolidBrush, 0, 0)
                End Using
            Catch ex
            End Try
            G.Dispose()
            SolidBrush.Dispose()
            transMatrix.Dispose()
            _canvasBitmap = New Drawing.Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
            MG = Graphics.FromImage(_canvasBitmap)
            MG.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            P = New Drawing.Point(0, 0)
            P1 = New Point(CType(Me._derivatives(NewItem), Single), CType(Me._offsetY2(NewItem), Single))
            P2 = New Point(CType(WindowsApplication1.Settings1.Default.AnimationWidth + Me._derivatives(NewItem), Single), CType(CSng(WidthInput.Value) - Me._offsetY2(NewItem), Single))
            P3 = New Point(CType(CSng(OffsetInput.Value) - Me._derivatives(NewItem), Single), CType(WindowsApplication1.Settings1.Default.AnimationHeight + Me._offsetY2(NewItem), Single))
            TmpP = New Drawing.Point() {P1, P2, P3}

            TmpRect = New Rectangle(0, 0, WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            tgd = Drawing.GraphicsUnit.Pixel
            MG.DrawImage(_sourceBitmap, TmpP, TmpRect, tgd)
            Format = PixelFormat.Format24bppRgb
            R = New Rectangle(0, 0, _canvasBitmap.Width, _canvasBitmap.Height)
            OrigBmpData = _canvasBitmap.LockBits(R, ImageLockMode.ReadWrite, Format)
            Ptr = OrigBmpData.Scan0
            ' Buffer holds Height rows of W bytes, so the last row begins at byte W * (Height -
            ' 1).
            bytes = (((_canvasBitmap.Width * _canvasBitmap.Height) * 3) + ((_canvasBitmap.Width Mod 4) * _canvasBitmap.Height))
            ReDim Buffer(bytes - 1)
            Marshal.Copy(Ptr, Buffer, 0, bytes)
            Marshal.Copy(Buffer, 0, Ptr, bytes)
            _canvasBitmap.UnlockBits(OrigBmpData)
            Dim W As Integer
            W = (_canvasBitmap.Width Mod 4) + (_canvasBitmap.Width * 3)
            Dim limit As Integer
            limit = _canvasBitmap.Height - 1
            MG.Dispose()
            ' Only the bottom row is scanned, pixel by pixel, with the same W - 6 byte limit as
            ' the downward search.
            Loopy = _canvasBitmap.Height - 1
            PrevBottom = W * Loopy
            For Walk = 0 To W - 6 Step 3
                Dim CurrentBottom As Integer
                CurrentBottom = Walk + PrevBottom
                If Buffer(CurrentBottom + 2) > 0 Or _
                    Buffer(CurrentBottom + 1) Or _
                    Buffer(CurrentBottom + 0) Then
                    If CurrentStep = Step_Renamed Then
                        ' Subtracting 20 drops the text back below the edge before one-pixel steps
                        ' raise it again.
                        bottom = bottom - 20
                        CurrentStep = 1
                        Exit For
                    Else
                        Exit Do
                    End If

                End If
            Next
        Loop
        ' SweepTopToBottom reads this value as its lower bound.
        _bottomLimit = bottom
    End Function
End Class
