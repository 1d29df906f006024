' Holds the form's drawing and layout state and three routines that use it. Most of that state is
' fixed-size arrays indexed by a slot (0 to 10), a panel, a row and a column, plus 24-bit bitmaps
' used as work surfaces. InitializeCellDefaults fills the per-slot arrays and copies the active
' panel's cell size into every slot. CaptureRegionBitmap then uses the selected slot's size to
' decide how large a screen grab from a PictureBox will be. RenderPreviewImages repaints
' _canvasBitmap from numbered image files, a fill color or a user-chosen file, depending on which
' background radio button is checked.
Imports System.Net.Sockets
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class MainForm3
    Inherits Form

    Friend WithEvents Label26 As Label

    ''' <summary>
    ''' VB runs the field initializers in this class, including every New Bitmap and the New
    ''' UdpClient, before InitializeComponent, so each work surface already exists when the controls
    ''' are created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Copies a rectangle of what is currently drawn on the control's surface, not its Image
    ''' property, into a new bitmap sized by the selected slot's tile width and height, and returns
    ''' a copy of that bitmap.
    ''' </summary>
    Public Function CaptureRegionBitmap(ByVal CapturePicBox As PictureBox, ByVal CaptureRect As RectangleF) As Bitmap

        Dim g1 As Graphics = CapturePicBox.CreateGraphics
        ' The bitmap's size comes from _tileWidths and _cellHeights3 at _selectedSlot, not from
        ' CaptureRect. A rectangle larger than the slot size is clipped to it. A slot size of zero
        ' makes the Bitmap constructor throw ArgumentException.
        Dim m_Bitmap As New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim g2 As Graphics = Graphics.FromImage(m_Bitmap)


        ' Both Graphics objects are reduced to raw device contexts so that BitBlt can copy between
        ' them directly; while an HDC is held, GDI+ calls on its Graphics must not be made.
        Dim dc1 As IntPtr = g1.GetHdc
        Dim dc2 As IntPtr = g2.GetHdc

        ' Copies CaptureRect.Width by CaptureRect.Height pixels, starting at (CaptureRect.X,
        ' CaptureRect.Y) on the control, to the top-left corner of the new bitmap.
        BitBlt(dc2, 0, 0, CaptureRect.Width, CaptureRect.Height, dc1, CaptureRect.X, CaptureRect.Y, 13369376)


        ' The blitted pixels reach m_Bitmap's GDI+ storage when dc2 is released, so both releases
        ' must come before the Clone on the next step.
        g1.ReleaseHdc(dc1)
        g2.ReleaseHdc(dc2)

        ' Setting the function name as the result does not leave the function, so the Dispose
        ' calls below still run after the copy has been taken.
        CaptureRegionBitmap = CType(m_Bitmap.Clone, Bitmap)

        g1.Dispose()
        g2.Dispose()

    End Function

    Dim _frameBitmap As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    ''' <summary>
    ''' Sets starting values in every per-slot array (slots 0 to 10) and in an 11 by 11 block of
    ''' _stepsX and _frameOffsets for the active panel only, then selects slot 1. It must run after
    ''' _cellWidths2 and _cellHeights2 hold the panel's size, because that size is copied into every
    ''' slot.
    ''' </summary>
    Public Function InitializeCellDefaults()

        Dim x, y As Byte
        For y = 0 To 10
            For x = 0 To 10
                ' panel is the first index here, so entries belonging to other panels keep
                ' whatever values they already had; y and x both stay within 0 to 10.
                _stepsX(panel, y, x) = 7
                _frameOffsets(panel, y, x) = 1
            Next
        Next

        ' Each per-slot array is declared (10), giving it 11 entries, so this loop reaches every
        ' entry, slot 0 included.
        For i As Byte = 0 To 10
            _cellWidthSpans(i) = 14
            _cellHeightSpans(i) = 13
            _cellWeightsA(i) = 5
            _cellWeightsB(i) = 3
            _cellDepthsA(i) = 18
            _cellDepthsA(i) = 18
            _cellDepthsB(i) = 18

            _cellDelayTicks(i) = 300

            _cellStepX(i) = 1
            _cellStepY(i) = 1

            _cellScaleFactors(i) = 6
            _cellRotationAngles(i) = 24
            _cellOpacityLevels(i) = 10
            _cellSpacingValues(i) = 6

            _cellPaletteBytes(i) = 8
            _cellIconBytes(i) = 8
            speed(i) = 1

            ' Every slot gets the same tile size as the active panel. For example, if
            ' _cellWidths2(panel) is 128 and _cellHeights2(panel) is 32, every later
            ' CaptureRegionBitmap call returns a 128 by 32 bitmap whatever slot is selected.
            _tileWidths(i) = _cellWidths2(panel)
            _cellHeights3(i) = _cellHeights2(panel)

        Next

        ' Leaves slot 1 selected, matching the field's own initial value, so the next capture
        ' reads slot 1's size.
        _selectedSlot = 1

    End Function

    Dim _colorPalette(10) As Color
    Dim _thumbnailBitmap As New Bitmap(64, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Public Function ScanBitmapRows(ByVal bmp As Bitmap, ByVal loadx As Short, ByVal loady As Short, _
                          ByVal maxw As Short) As Bitmap
        For _frameIndex = loadx To loady
            For x As Short = loadx To maxw
                bmp.GetPixel(loady, maxw)
            Next
        Next
    End Function

    Function BuildHeaderState()

    End Function

    Function BuildFooterState()

    End Function

    ''' <summary>
    ''' Each of these work surfaces is a fixed 128 by 32, 24-bit-per-pixel bitmap allocated when the
    ''' form is constructed.
    ''' </summary>
    Dim _sourceBitmap As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _layerBitmapA As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _layerBitmapB As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _layerBitmapC As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _composedTile As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    ''' <summary>
    ''' Selects which 0 to 10 entry of the per-slot arrays CaptureRegionBitmap uses for its output
    ''' size.
    ''' </summary>
    Dim _selectedSlot As Byte = 1
    ''' <summary>
    ''' Arrays declared with (10) hold 11 values, one per slot 0 to 10.
    ''' </summary>
    Dim _cellStateBytes(10) As Byte
    Dim _cellWidthSpans(10) As Single
    Dim _cellLevelsA(10) As Single
    Dim _cellLevelsB(10) As Single
    Dim _cellHeightSpans(10) As Single
    Dim _cellWeightsA(10) As Single
    Dim _cellWeightsB(10) As Single
    Dim _cellLevelsC(10) As Single
    Dim _cellLevelsD(10) As Single
    Dim _cellLevelsE(10) As Single
    Dim _cellDepthsA(10) As Single
    Dim _cellDepthsB(10) As Single
    Dim _cellFlagsA(10) As Byte
    Dim _cellFlagsB(10) As Byte
    Dim _blueLevels(10) As Byte
    Dim _cellDelayTicks(10) As Short
    Dim _cellModeBytes(10) As Byte

    ''' <summary>
    ''' These three arrays are sized alike, 10001 entries each, so one index can address a page's
    ''' bitmap together with its X and Y offsets.
    ''' </summary>
    Dim _pageBitmaps(10000) As Bitmap
    Dim _pageOffsetsX(10000) As Short
    Dim _pageOffsetsY(10000) As Short

    Dim _pageCounts(10) As Short
    Dim _pageIds(10) As Integer
    Dim _canvasBitmap As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _outputBitmap As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _tileBitmapA As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _tileBitmapB As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _tileBitmapC As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _tileBitmapD As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _previewTile As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    ''' <summary>
    ''' The title text is produced when the form is constructed by calling SettingKeys.bem, rather
    ''' than being written as a literal.
    ''' </summary>
    Dim _titleText As String = SettingKeys.bem("M^[")

    ''' <summary>
    ''' Repaints _canvasBitmap in place. The three background modes are tested as separate If
    ''' blocks, not ElseIf, so if more than one radio button were checked each matching block would
    ''' run in order and the later one would paint over the earlier.
    ''' </summary>
    Function RenderPreviewImages()
        If BackgroundRadio3.Checked Then
            If BackgroundComboBox.Text <> SettingKeys.bem("") Then
                ' A file is attempted only when the combo text differs from all three values
                ' returned by SettingKeys.bem.
                If BackgroundComboBox.Text <> SettingKeys.bem("LHY") Then
                    If BackgroundComboBox.Text <> SettingKeys.bem("HVQ[PHL") Then
                        ' The counter goes up before the path is built, so successive calls step
                        ' through numbered files for the chosen name. It also goes up when the
                        ' file is missing, so that number is skipped.
                        _animationMode += 1
                        ' The path is the startup folder, then decoded text, the combo's text,
                        ' more decoded text, the counter and a decoded suffix. File.Exists keeps
                        ' the Bitmap constructor below from throwing on a missing file.
                        If File.Exists(Application.StartupPath & SettingKeys.bem(ChrW(16) & "^QVR^KVPQ" & ChrW(16)) & BackgroundComboBox.Text & SettingKeys.bem(ChrW(16)) & _animationMode & SettingKeys.bem(ChrW(17) & "]RO")) Then
                            _loadedBitmap = New Bitmap(Application.StartupPath & SettingKeys.bem(ChrW(16) & "^QVR^KVPQ" & ChrW(16)) & BackgroundComboBox.Text & SettingKeys.bem(ChrW(16)) & _animationMode & SettingKeys.bem(ChrW(17) & "]RO"))
                            ' Images wider than 512 or taller than 128 are still loaded into
                            ' _loadedBitmap but are not drawn, so the canvas keeps its previous
                            ' contents.
                            If _loadedBitmap.Width <= 512 Then
                                If _loadedBitmap.Height <= 128 Then
                                    Dim g As Graphics = Graphics.FromImage(_canvasBitmap)
                                    ' Scale factors that map the loaded image onto the canvas. For
                                    ' a 512 by 128 file on the 128 by 32 canvas, sx = 128/512 =
                                    ' 0.25 and sy = 32/128 = 0.25.
                                    Dim sx As Single = _canvasBitmap.Width / _loadedBitmap.Width
                                    Dim sy As Single = _canvasBitmap.Height / _loadedBitmap.Height
                                    g.ResetTransform()
                                    g.ScaleTransform(sx, sy)
                                    ' Each offset is the scale factor squared. In the example
                                    ' above, offX = 0.25 × 0.25 = 0.0625.
                                    Dim offX As Single = _canvasBitmap.Width / _loadedBitmap.Width * (_canvasBitmap.Width / _loadedBitmap.Width)
                                    Dim offY As Single = _canvasBitmap.Height / _loadedBitmap.Height * (_canvasBitmap.Height / _loadedBitmap.Height)
                                    ' The translation is appended after the scale. A point drawn
                                    ' at (sx, sy) is first scaled to (sx², sy²) and then shifted
                                    ' back by the same amount, so the image's top-left lands at
                                    ' the canvas origin. For sx = 2, the point (2, 2) scales to
                                    ' (4, 4) and shifts to (0, 0).
                                    g.TranslateTransform(-offX, -offY, System.Drawing.Drawing2D.MatrixOrder.Append)
                                    g.DrawImage(_loadedBitmap, sx, sy)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Clear fills the whole canvas with the dialog's color whatever transform is set,
        ' replacing anything drawn before.
        If BackgroundRadio1.Checked Then
            Dim clearGraphics As Graphics = Graphics.FromImage(_canvasBitmap)
            clearGraphics.ResetTransform()
            clearGraphics.ScaleTransform(1, 1)
            clearGraphics.TranslateTransform(0, 0, System.Drawing.Drawing2D.MatrixOrder.Append)
            clearGraphics.Clear(FillColorDialog.Color)
        End If

        If BackgroundRadio2.Checked Then
            ' The image is loaded only while _hasLoadedImage is False. Once it is True, later
            ' calls reuse _loadedBitmap, so a new path typed into BackgroundPathTextBox is not
            ' read while the flag stays set.
            If Not _hasLoadedImage Then
                If File.Exists(BackgroundPathTextBox.Text) Then
                    _loadedBitmap = New Bitmap(BackgroundPathTextBox.Text)
                    _hasLoadedImage = True
                Else
                    ' When the path does not exist, a blank bitmap the size of the panel times its
                    ' scale is made, for example 64 × 2 by 16 × 2 = 128 by 32. The flag stays
                    ' False, so nothing is drawn and the next call looks for the file again. A
                    ' product of zero makes this constructor throw.
                    _loadedBitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                End If
            End If
            ' Uses the same scale, translate and draw steps as the numbered-file mode, but without
            ' the 512 by 128 size limit.
            If _hasLoadedImage Then
                Dim drawGraphics As Graphics = Graphics.FromImage(_canvasBitmap)
                Dim bx As Single = _canvasBitmap.Width / _loadedBitmap.Width
                Dim byy As Single = _canvasBitmap.Height / _loadedBitmap.Height
                drawGraphics.ResetTransform()
                drawGraphics.ScaleTransform(bx, byy)
                Dim bOffX As Single = _canvasBitmap.Width / _loadedBitmap.Width * (_canvasBitmap.Width / _loadedBitmap.Width)
                Dim bOffY As Single = _canvasBitmap.Height / _loadedBitmap.Height * (_canvasBitmap.Height / _loadedBitmap.Height)
                drawGraphics.TranslateTransform(-bOffX, -bOffY, System.Drawing.Drawing2D.MatrixOrder.Append)
                drawGraphics.DrawImage(_loadedBitmap, bx, byy)
            End If
        End If
    End Function

    Dim _labelTexts(10) As String

    ''' <summary>
    ''' Like the arrays above, each of these per-slot arrays has 11 entries, indexed 0 to 10.
    ''' </summary>
    Dim _enabledFlags(10) As Boolean
    Dim _cellXOffsets(10) As Short
    Dim _cellYOffsets(10) As Short
    Dim _cellWidths(10) As Short
    Dim _cellHeights(10) As Short
    Dim _cellStepX(10) As Short
    Dim _cellStepY(10) As Short
    Dim _anchorX(10) As Short
    Dim _anchorY(10) As Short

    Dim _cellVisibleFlags(10) As Boolean

    Dim _cellOrderIndexes(10) As Short
    Dim _cellColorCodes(10) As Byte
    Dim _cellAlphaBytes(10) As Byte
    Dim _cellBlendBytes(10) As Byte

    Dim _cellLockFlags(10) As Boolean
    Dim _cellHoverFlags(10) As Boolean
    Dim _cellSelectedFlags(10) As Boolean
    Dim _cellDirtyFlags(10) As Boolean
    Dim _cellAnchorIndexes(10) As Short
    Dim _cellSnapFlags(10) As Boolean

    Dim _cellInvertFlags(10) As Boolean
    Dim _cellMirrorFlags(10) As Boolean

    Dim _cellPinnedFlags(10) As Boolean
    Dim _cellHiddenFlags(10) As Boolean

    Dim _cellAnimatingFlags(10) As Boolean

    Dim _cellScaleFactors(10) As Single
    Dim _cellRotationAngles(10) As Single
    Dim _cellOpacityLevels(10) As Single

    Dim _cellSpacingValues(10) As Single
    Dim _cellPriorityShorts(10) As Short

    Dim _cellBusyFlags(10) As Boolean
    Dim _cellGroupShorts(10) As Short

    Dim _cellLinkedFlags(10) As Boolean
    Dim _cellTypeBytes(10) As Byte

    Dim _cellCheckedFlags(10) As Boolean
    Dim _cellPaletteBytes(10) As Byte

    Dim _cellIconBytes(10) As Byte

    Dim _cellTimingShorts(10) As Short
    ''' <summary>
    ''' Each sample buffer holds 4097 bytes, indices 0 to 4096.
    ''' </summary>
    Dim _sampleBufferA(4096) As Byte
    Dim _sampleBufferB(4096) As Byte


    Dim _gridBitmapA As New Bitmap(256, 128, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _gridBitmapB As New Bitmap(256, 128, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

    Dim _isGridBusy As Boolean = False

    ''' <summary>
    ''' Ten arrays, each holding 101 bitmap references, indices 0 to 100. Every reference is Nothing
    ''' until one is assigned.
    ''' </summary>
    Dim Slot1Images(100) As Bitmap
    Dim Slot2Images(100) As Bitmap

    Dim Slot3Images(100) As Bitmap
    Dim Slot4Images(100) As Bitmap

    Dim Slot5Images(100) As Bitmap
    Dim Slot6Images(100) As Bitmap

    Dim Slot7Images(100) As Bitmap
    Dim Slot8Images(100) As Bitmap

    Dim Slot9Images(100) As Bitmap
    Dim Slot10Images(100) As Bitmap

    Dim _gridShortsA(10) As Short
    Dim _flagTable(10) As Short

    Dim _gridShortsC(10) As Short
    Dim _gridShortsD(10) As Short

    Dim _gridShortsE(10) As Short
    Dim _gridShortsF(10) As Short

    Dim _gridShortsG(10) As Short
    Dim _gridShortsH(10) As Short
    Dim _gridShortsI(10) As Short
    Dim _gridShortsJ(10) As Short

    Dim _gridShortsK(10) As Short
    Dim _gridShortsL(10) As Short

    Dim _gridFlagsA(10) As Boolean

    ''' <summary>
    ''' Per-slot byte values, set to 1 for every slot by InitializeCellDefaults.
    ''' </summary>
    Dim speed(10) As Byte
    Dim _gridFlagsB(10) As Boolean
    Dim _inputBuffer(1030) As Byte
    Dim _gridByteA(10) As Byte
    Dim _gridByteB(10) As Byte

    Dim _gridByteC(10) As Byte

    Dim _gridShortsM(10) As Short

    Dim _gridFlagsC(10) As Boolean
    Dim _gridIntIds(10) As Integer

    Dim _gridStrings(10) As String
    Dim _gridModeByte As Byte = 1
    Dim _gridReadyFlag As Boolean = True

    ''' <summary>
    ''' Both arrays have 16385 rows of 13 bytes each.
    ''' </summary>
    Dim _bitPlanes(16384, 12) As Byte
    Dim _outputBuffer(16384, 12) As Byte

    Dim _lowerLimit(10) As Short
    Dim _lowerLimitCopy(10) As Short

    Dim _scratchBitmap01 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap02 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap03 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap04 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap05 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap06 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap07 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap08 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

    Dim _scratchBitmap09 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap10 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap11 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap12 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap13 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap14 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap15 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap16 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

    Dim _scratchBitmap17 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap18 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap19 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _scratchBitmap20 As New Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

    ''' <summary>
    ''' These grids measure 51 by 51 by 11. InitializeCellDefaults indexes _stepsX and _frameOffsets
    ''' as (panel, y, x), so their first index is the panel.
    ''' </summary>
    Dim _stepsX(50, 50, 10) As Integer
    Dim _frameOffsets(50, 50, 10) As Integer
    Dim _baseX(50, 10) As Short
    Dim _rowStateB(50, 10) As Short
    Dim _baseY(50, 10) As Short
    Dim _altBaseX(50, 10) As Short
    Dim _altBaseY(50, 10) As Short
    ''' <summary>
    ''' Color elements start as the default Color structure until something writes them.
    ''' </summary>
    Dim _colorGrid01(50, 50, 10) As Color
    Dim _outlineColors(50, 50, 10) As Color
    Dim _colorGrid03(50, 50, 10) As Color
    Dim _colorGrid04(50, 50, 10) As Color
    Dim _colorGrid05(50, 50, 10) As Color
    Dim _colorGrid06(50, 50, 10) As Color
    Dim _fillColors(50, 50, 10) As Color

    Dim _accentColors(50, 50, 10) As Color
    Dim _colorGrid09(50, 50, 10) As Color
    Dim _colorGrid10(50, 50, 10) As Color
    Dim _colorGrid11(50, 50, 10) As Color
    Dim _colorGrid12(50, 50, 10) As Color
    Dim _colorGrid13(50, 50, 10) As Color

    Dim _colorGrid14(50, 50, 10) As Color

    Dim _boolGrid01(50, 50, 10) As Boolean
    Dim _boolGrid02(50, 50, 10) As Boolean
    Dim _boolGrid03(50, 50, 10) As Boolean

    Dim _boolGrid04(50, 50, 10) As Boolean
    Dim _boolGrid05(50, 50, 10) As Boolean

    Dim _boolGrid06(50, 50, 10) As Boolean
    Dim _boolGrid07(50, 50, 10) As Boolean

    Dim _boolGrid08(50, 50, 10) As Boolean
    Dim _boolGrid09(50, 50, 10) As Boolean

    Dim _boolGrid10(50, 50, 10) As Boolean
    Dim _boolGrid11(50, 50, 10) As Boolean

    Dim _activeFlags(50, 50, 10) As Boolean
    Dim _boolGrid13(50, 50, 10) As Boolean


    Dim _boolGrid14(50, 50, 10) As Boolean
    Dim _boolGrid15(50, 50, 10) As Boolean

    Dim _boolGrid16(50, 50, 10) As Boolean
    ''' <summary>
    ''' Font elements are references and stay Nothing until assigned.
    ''' </summary>
    Dim _fontGrid(50, 50, 10) As Font

    Dim _boolGrid17(50, 50, 10) As Boolean
    Dim _handLength(50, 50, 10) As Short

    Dim _handWidth(50, 50, 10) As Short

    Dim _handOffset(50, 50, 10) As Short

    Dim _handTilt(50, 50, 10) As Short

    Dim _labelShift(50, 50, 10) As Short

    Dim _anchorX2(50, 50, 10) As Short

    Dim _advanceX(50, 50, 10) As Short

    Dim _anchorY2(50, 50, 10) As Short
    Dim _glyphWidth(50, 50, 10) As Short
    Dim _advanceY(50, 50, 10) As Short
    Dim _glyphHeight(50, 50, 10) As Short
    Dim _dotSize(50, 50, 10) As Short
    Dim _dotCount(50, 50, 10) As Short
    Dim _fontSize(50, 50, 10) As Short
    Dim _fontSpacing(50, 50, 10) As Short
    Dim _shortGrid16(50, 50, 10) As Short
    Dim _boolGrid18(50, 50, 10) As Boolean

    Dim _captionA(50, 50, 10) As String
    Dim _captionB(50, 50, 10) As String

    Dim _captionC(50, 50, 10) As String
    Dim _imageFileName(50, 50, 10) As String

    Dim _boolGrid19(50, 50, 10) As Boolean
    Dim _stringGrid05(50, 50, 10) As String

    Dim _lookupTable(256) As Short

    Dim _cellLabels(50, 50, 10) As String
    Dim _fieldTexts(50, 50, 10) As String
    Dim _npTexts(50, 50, 10) As String
    Dim _boolGrid20(50, 50, 10) As Boolean

    Dim _boolGrid21(50, 50, 10) As Boolean
    Dim _boolGrid22(50, 50, 10) As Boolean

    Dim _captionTexts(50, 50, 10) As String
    Dim _qwChecked(50, 10) As Boolean

    Dim _shortGrid17(50, 10) As Short
    Dim _omValues(50, 10) As Short

    Dim _bitmapSlots(255) As Bitmap

    ''' <summary>
    ''' _clickedRow and _clickedCol start at 16 and 4, the same as this bitmap's width and height.
    ''' </summary>
    Dim _canvasImage As New Bitmap(16, 4, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _clickedRow As Byte = 16
    Dim _clickedCol As Byte = 4

    Dim _anchorRow As Integer = 1
    Dim _anchorCol As Integer = 1

    Dim _loadedTile As New Bitmap(16, 4, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim _previewCellWidth As Byte = 16
    Dim _previewCellHeight As Byte = 4

    Dim _pendingRow As Integer = 1
    Dim _pendingCol As Integer = 1

    ''' <summary>
    ''' A 16 by 4 placeholder. RenderPreviewImages replaces it with the loaded or fallback bitmap.
    ''' </summary>
    Dim _loadedBitmap As New Bitmap(16, 4, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

    Dim _sourcePathText As String = SettingKeys.bem("k^]o^XZ" & ChrW(14))

    Dim _boolRowFlags(50) As Boolean
    ''' <summary>
    ''' This grid has 52 by 52 entries, one more in each direction than the 0 to 50 row grids.
    ''' </summary>
    Dim _cellUsed(51, 51) As Boolean

    Dim _lockedFlags(50, 50, 10) As Boolean
    Dim _leftEdge(50, 50, 10) As Short

    Dim _originY(50, 50, 10) As Short
    Dim _rightEdge(50, 50, 10) As Short

    Dim _bottomEdge(50, 50, 10) As Short

    Dim _panelStates(50) As Byte
    ''' <summary>
    ''' Per-panel cell size. InitializeCellDefaults copies it into every slot's tile size, and
    ''' RenderPreviewImages multiplies it by _scaleX and _scaleY to size its fallback bitmap.
    ''' </summary>
    Dim _cellWidths2(50) As Short
    Dim _cellHeights2(50) As Short
    Dim _colorTones(50) As Short
    Dim _colorRowValues(50) As Color

    Dim _colorRowValuesB(50) As Color
    Dim _filePaths(50) As String

    Dim _shortRowValuesA(50) As Short
    Dim _animSpeed(50) As Short

    Dim _codeValues(50) As Short
    Dim _boolRowValuesA(50) As Boolean
    Dim _boolRowValuesB(50) As Boolean
    Dim _boolRowValuesC(50) As Boolean

    Dim _borderX(50) As Short
    Dim _borderY(50) As Short

    Dim _backgroundX(50) As Short
    Dim _backgroundY(50) As Short

    Dim _animWidths(50) As Short
    Dim _animHeights(50) As Short

    Dim _lastSlot(50) As Short
    Dim _iconNames(50) As String

    Dim _lastGroup(50) As Short
    Dim _checkValues(50) As Short

    Dim _hubNames(50) As String
    Dim _cardNames(50) As String

    Dim _floatRowValues(50) As Single
    Dim _allowFlags(50) As Boolean
    Dim _majazFlags(50) As Boolean
    ''' <summary>
    ''' Per-panel multipliers used with _cellWidths2 and _cellHeights2 when RenderPreviewImages
    ''' makes its fallback bitmap.
    ''' </summary>
    Dim _scaleX(50) As Short

    Dim _scaleY(50) As Short
    Dim PanelIsColor(50) As Boolean

    Dim _fontNames(50, 50, 10) As String
    Dim _fontStyleGrid(50, 50, 10) As FontStyle
    Dim _defaultStep As Short = 1
    Dim _boolRowValuesG(50) As Boolean
    Dim _initialized As Boolean = False
    Dim _handleMargin As Byte = 12
    Dim _edgeThreshold As Byte = 6

    Dim _originX As Short = 410
    Dim _originY2 As Short = 115
    Dim _cursorX As Short = 134
    Dim _counter As Short = 125

    Dim _packetBuffer(100) As Byte
    ''' <summary>
    ''' Created when the form is constructed, with no endpoint given.
    ''' </summary>
    Dim _udpClient As New UdpClient
    ''' <summary>
    ''' _packet and _dataBuffer each hold 1076 bytes, indices 0 to 1075.
    ''' </summary>
    Dim _packet(1075) As Byte
    Dim _dataBuffer(1075) As Byte

    Dim _buffer(1100) As Byte
    Dim _frameShorts(120) As Short
    Dim _frameBytesB(1000) As Byte
    Dim _cellKinds(50, 50, 10) As Byte
    Dim _cellCodes(50, 50, 10) As Byte
    ''' <summary>
    ''' The active panel, starting at 1. It is the index into _cellWidths2, _cellHeights2, _scaleX
    ''' and _scaleY, and the first index of _stepsX and _frameOffsets.
    ''' </summary>
    Dim panel As Byte = 1

    Dim _activePanelAlt As Byte = 0

    Dim _scaleX2 As Short = 2
    Dim _scaleY2 As Short = 2

    ''' <summary>
    ''' These arrays have 51 entries, but InitializeCellDefaults writes only entries 0 to 10, and
    ''' CaptureRegionBitmap reads them at _selectedSlot.
    ''' </summary>
    Dim _tileWidths(50) As Short
    Dim _cellHeights3(50) As Short

    Dim _panelNodeIndex(50) As Short
    Dim _childNodeIndex(50, 50) As Short
    Dim _leafNodeIndex(50, 50, 10) As Short

    Dim _folderPaths(50, 100) As String
    Dim _filePaths2(50, 100) As String
    Dim _basePaths(50, 100) As String
    Dim _backupPaths(50, 100) As String
    Dim _attemptCounts(50) As Short

    Dim _matchCounts(50) As Short
    Dim _hasPage As Boolean = False
    Dim _countsPerSlot(50) As Integer

    Dim _panelByteIndexes(100) As Byte

    Dim _pageIndex As Byte = 1

    Dim _panelBitmaps(10000) As Bitmap
    ''' <summary>
    ''' Four buffers of 1196609 bytes each, about 4.8 million bytes in all, allocated when the form
    ''' is constructed.
    ''' </summary>
    Dim _primaryData(1196608) As Byte
    Dim _secondaryData(1196608) As Byte
    Dim _bufferC(1196608) As Byte
    Dim _bufferD(1196608) As Byte

    Dim _isPanelDirty As Boolean = False
    Dim _panelScale As Short = 1

    ''' <summary>
    ''' A single Random instance held by the form.
    ''' </summary>
    Dim _randomSource As New System.Random

End Class
