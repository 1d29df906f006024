' Declares the controls of a Windows Forms window together with a large block of private state
' that the form's handlers share: drawing bitmaps, frame arrays, colour channels, positions,
' counters and flags. Most drawing surfaces are 128 by 32 pixel 24-bit RGB bitmaps. Beside them
' sit 256 by 128 and 16 by 4 bitmaps, frame arrays of 10,001 bitmap slots, and numeric arrays of
' up to a million entries, all allocated when the form object is created. The constructor builds
' the control tree through InitializeComponent after every field initializer has run, and Dispose
' releases the components container before handing off to the base form.
Imports Persia

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class AnimationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds non-control components created during form setup; Dispose releases it only on the
    ''' disposing path and only when it is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handler methods attach to these fields through Handles clauses; assigning a
    ''' different control to one of these fields moves those handlers to the new instance and
    ''' detaches them from the old one.
    ''' </summary>
    Friend WithEvents StartButton3 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents Button37 As System.Windows.Forms.Button
    Friend WithEvents Button43 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button40 As System.Windows.Forms.Button
    Friend WithEvents Button41 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents Button42 As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button45 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button44 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Button47 As System.Windows.Forms.Button
    Friend WithEvents Button46 As System.Windows.Forms.Button
    Friend WithEvents Button48 As System.Windows.Forms.Button
    Friend WithEvents Button49 As System.Windows.Forms.Button
    Friend WithEvents Button50 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents ColorPicker2 As System.Windows.Forms.ColorDialog
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so the three timer handlers run between
    ''' other UI events and can read or change these bitmaps and controls without locking.
    ''' </summary>
    Friend WithEvents SettingsTimer As System.Windows.Forms.Timer
    Friend WithEvents ColumnCountInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown19 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents NumericUpDown11 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents RefreshTimer2 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents AnimationTimer As System.Windows.Forms.Timer
    Friend WithEvents BackgroundColorPicker As System.Windows.Forms.ColorDialog
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button55 As System.Windows.Forms.Button
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button56 As System.Windows.Forms.Button
    Friend WithEvents Button57 As System.Windows.Forms.Button
    Friend WithEvents Button58 As System.Windows.Forms.Button
    Friend WithEvents Button59 As System.Windows.Forms.Button
    Friend WithEvents Button60 As System.Windows.Forms.Button
    Friend WithEvents Button61 As System.Windows.Forms.Button
    Friend WithEvents Button62 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button64 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button53 As System.Windows.Forms.Button
    Friend WithEvents Button54 As System.Windows.Forms.Button
    Friend WithEvents Button65 As System.Windows.Forms.Button
    Friend WithEvents Button66 As System.Windows.Forms.Button
    Friend WithEvents Button51 As System.Windows.Forms.Button
    Friend WithEvents Button52 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Button69 As System.Windows.Forms.Button
    Friend WithEvents Button68 As System.Windows.Forms.Button
    Friend WithEvents Button67 As System.Windows.Forms.Button
    Friend WithEvents Button70 As System.Windows.Forms.Button
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Button74 As System.Windows.Forms.Button
    Friend WithEvents Button75 As System.Windows.Forms.Button
    Friend WithEvents Button76 As System.Windows.Forms.Button
    Friend WithEvents Button71 As System.Windows.Forms.Button
    Friend WithEvents Button72 As System.Windows.Forms.Button
    Friend WithEvents Button73 As System.Windows.Forms.Button
    Friend WithEvents Button77 As System.Windows.Forms.Button
    Friend WithEvents Button78 As System.Windows.Forms.Button
    Friend WithEvents Button79 As System.Windows.Forms.Button
    Friend WithEvents _fontList As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Format24bppRgb uses three bytes per pixel, so a 128 by 32 surface holds 128*32*3 = 12,288
    ''' bytes of pixel data; every other 128 by 32 field below has the same size and format, so a
    ''' pixel coordinate means the same place in each of them.
    ''' </summary>
    Private _frameBitmap As New System.Drawing.Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _fillColor As System.Drawing.Color
    Private _backColor As System.Drawing.Color
    ''' <summary>
    ''' At 64 by 24 this bitmap has an 8:3 aspect ratio, not the 4:1 of the 128 by 32 surfaces, so
    ''' copying between them at the same coordinates does not map corner to corner.
    ''' </summary>
    Private _thumbnailBitmap As New System.Drawing.Bitmap(64, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _previewBitmap As New System.Drawing.Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _fontIndex As Single
    Private _offsetFactor As Single
    Private _effectMode As Byte
    Private _offsetX2 As Single
    Private _startX As Single
    Private _startY As Single
    Private _textCenterX As Single
    Private _textCenterY As Single
    Private _endPosition As Single
    Private _stepX As Single
    Private _stepY As Single
    Private _currentOffset As Single
    ''' <summary>
    ''' _baseSpeed and _scaleY start at 10.0; every Single field without an initializer starts at
    ''' 0.0.
    ''' </summary>
    Private _baseSpeed As Single = 10.0F
    Private _scaleY As Single = 10.0F
    ''' <summary>
    ''' Colour channels are kept as Byte, which matches the 0 to 255 range of a Color component;
    ''' with VB's default overflow checking, assigning a value outside that range raises an
    ''' OverflowException.
    ''' </summary>
    Private _currentRed As Byte
    Private _currentGreen As Byte
    Private _currentBlue As Byte
    ''' <summary>
    ''' The 300 starting value sits far below the 10,001 slots of the frame arrays.
    ''' </summary>
    Private _maxFrames As Short = 300
    Private _effectType As Byte
    ''' <summary>
    ''' VB array bounds are upper bounds, so (10000) gives indices 0 to 10000, that is 10,001 slots,
    ''' each Nothing until a bitmap is assigned; _frameDelays and _frameEffects have the same bound,
    ''' so one index reaches a matching slot in all three.
    ''' </summary>
    Private _frameBuffer(10000) As System.Drawing.Bitmap
    Private _frameDelays(10000) As Short
    Private _frameEffects(10000) As Short
    ''' <summary>
    ''' A Short reaches 32,767, which covers every index up to 10000.
    ''' </summary>
    Private _bufferCount As Short
    Private _bufferIndex As Integer
    Private _canvasBitmap As New System.Drawing.Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _sourceBitmap As New System.Drawing.Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _maskBitmap As New System.Drawing.Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _overlayBitmap As New System.Drawing.Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _tempBitmap As New System.Drawing.Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    ''' <summary>
    ''' Field initializers run when the object is constructed, before the constructor body calls
    ''' InitializeComponent, so this text is already set while the controls are being built.
    ''' </summary>
    Private _displayText As String = Localizer.GetString("M^[")
    Private _textX As Single
    Private _textY As Single
    Private _isBold As Boolean
    Private _isItalic As Boolean
    Private _fileName As String
    Private _useGradient As Boolean
    Private _gradientStartColor As System.Drawing.Color
    Private _gradientRed As Byte
    Private _gradientGreen As Byte
    Private _gradientBlue As Byte
    Private _gradientEndColor As System.Drawing.Color
    Private _endRed As Byte
    Private _endGreen As Byte
    Private _endBlue As Byte
    Private _drawX As Short
    Private _drawY As Short
    Private _drawWidth As Short
    Private _drawHeight As Short
    Private _stepSize As Short = 1
    Private _direction As Short = 1
    Private _mouseStartX As Short
    Private _mouseStartY As Short
    Private _isSelecting As Boolean
    Private _selectionSize As Short
    Private _brushSize As Byte
    Private _toolMode As Byte
    Private _shapeMode As Byte
    Private _showGrid As Boolean
    Private _isDrawing As Boolean
    Private _isErasing As Boolean
    Private _isModified As Boolean
    Private _isPaused As Boolean
    Private _delayCounter As Short
    Private _frameDelay As Short
    Private _loopAnimation As Boolean
    Private _isReversed As Boolean
    Private _hasStarted As Boolean
    Private _isCenteredY As Boolean
    Private _isMirrored As Boolean
    Private _isMirroredVertical As Boolean
    Private _baseY As Single = -6.0F
    Private _baseX As Single = 24.0F
    Private _speedX As Single = 10.0F
    Private _speedY As Single = 6.0F
    Private _pixelX2 As Integer = 7
    Private _pixelY2 As Integer = 1
    Private _tick As Short
    Private _isVisible As Boolean
    Private _blinkCounter As Short
    Private _blinkState As Boolean
    Private _blinkMode As Byte
    Private _isFlashing As Boolean
    ''' <summary>
    ''' Both grid dimensions start at 8 and, as Byte, cannot exceed 255.
    ''' </summary>
    Private _gridWidth As Byte = 8
    Private _gridHeight As Byte = 8
    Private _charIndex As Short
    Private _charCount As Short
    Private _charWidth As Short
    Private _columnCount As Short
    Private _rowCount As Short
    ''' <summary>
    ''' (8192) gives 8,193 bytes per array.
    ''' </summary>
    Private _columnData(8192) As Byte
    Private _columnMask(8192) As Byte
    Private _dataLength As Short
    ''' <summary>
    ''' Two-dimensional bounds also count from zero, so each of these arrays is 8,193 by 13, that is
    ''' 106,509 bytes.
    ''' </summary>
    Private _pixelData(8192, 12) As Byte
    Private _pixelMask(8192, 12) As Byte
    Private _workFrame As New System.Drawing.Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    ''' <summary>
    ''' 256 by 128 is twice as wide and four times as tall as the 128 by 32 surfaces, giving
    ''' 256*128*3 = 98,304 bytes of pixel data per bitmap.
    ''' </summary>
    Private _largeBitmap As New System.Drawing.Bitmap(256, 128, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _largeBitmap2 As New System.Drawing.Bitmap(256, 128, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _isRunning As Boolean = False
    ''' <summary>
    ''' Each of these arrays has 10,001 slots, all Nothing until frames are stored in them.
    ''' </summary>
    Private _sourceFrames(10000) As System.Drawing.Bitmap
    Private _renderedFrames(10000) As System.Drawing.Bitmap
    Private _frameCount As Short
    Private _frameIndex As Short
    Private _statusText As String
    ''' <summary>
    ''' A jagged array: it stays Nothing until assigned, and each row is a separate array that can
    ''' be given its own length.
    ''' </summary>
    Private _colorRows As System.Drawing.Color()()
    Private _colorIndex As Short
    Private _rowStart As Short
    Private _rowEnd As Short
    Private _columnStart As Short
    Private _passIndex As Short
    Private _pixelX As Short
    Private _pixelY As Short
    Private _moveX As Short
    Private _moveY As Short
    Private _offsetX As Short
    Private _offsetY3 As Short
    Private _targetX As Short
    Private _targetY As Short
    Private _moveHorizontal As Boolean
    Private _moveVertical As Boolean
    Private speed As Single = 1.0F
    Private _animationType As Byte
    Private _isAnimating As Boolean
    Private _isFinished As Boolean
    ''' <summary>
    ''' 1,031 slots; each slot is a Byte, so any value stored in it lies between 0 and 255.
    ''' </summary>
    Private _randomOrder(1030) As Byte
    Private _stepIndex As Byte
    Private _stepCount As Byte
    Private _transitionType As Byte
    Private _transitionStep As Short
    Private _hasImage As Boolean
    Private _imageIndex As Integer
    Private _imagePath As String
    ''' <summary>
    ''' _zoom starts at 1 and _needsReload starts True, so that flag is already set before any
    ''' handler runs.
    ''' </summary>
    Private _zoom As Byte = 1
    Private _needsReload As Boolean = True
    Private _frameLeft As Short = 410
    Private _frameTop As Short = 115
    Private _pointX As Short = 134
    Private _pointY As Short = 125
    Private _lastMouseX As Short
    Private _lastMouseY As Short
    Private _dragging As Boolean
    Private _mouseDown As Boolean
    Private _imageRightEdge As Integer
    Private _bottomValue As Integer
    Private _lastPositionDownward As Integer
    Private _bottomLimit As Integer
    Private work As String
    Private _isBusy As Boolean
    Private _ignoreLimits As Boolean
    Private _isLoading As Boolean
    Private _colorMode As Byte
    Private panel As Short
    Private _textWidth As Single
    Private _textHeight As Single
    Private _panelIndex As Short
    Private _setIndex As Short
    Private _backBitmap As System.Drawing.Bitmap
    Private _foreBitmap As System.Drawing.Bitmap
    Private _stripBitmap As System.Drawing.Bitmap
    Private _currentFrame As System.Drawing.Bitmap
    Private _sourceImage As System.Drawing.Bitmap
    Private _hasSource As Boolean
    ''' <summary>
    ''' With bounds of 100000, each of these Single arrays has 100,001 entries of 4 bytes, about 400
    ''' KB each, allocated when the form is constructed.
    ''' </summary>
    Private _rowScales(100000) As Single
    Private _rowHeights(100000) As Single
    ''' <summary>
    ''' A bound of 1000000 gives 1,000,001 Singles, about 4 MB per array; _offsetY, _scaleFactors,
    ''' _waveX and _waveY together take about 16 MB as soon as the form object exists.
    ''' </summary>
    Private _offsetY(1000000) As Single
    Private _scaleFactors(1000000) As Single
    Private _indexValues(100000) As Single
    Private _derivatives(100000) As Single
    Private _offsetY2(100000) As Single
    Private _columnIndex As Short
    Private _rowIndex As Short
    Private _rowTotal As Short
    Private _columnTotal As Short
    Private _cycleCounter As Short
    ''' <summary>
    ''' _baseScale starts at 20.0 and _waveCount at 3; _baseScale2, _decayRate, _amplitude and the
    ''' other Singles after them start at 0.0.
    ''' </summary>
    Private _baseScale As Single = 20.0F
    Private _waveCount As Short = 3
    Private _baseScale2 As Single
    Private _decayRate As Single
    Private _amplitude As Single
    Private _offsetBase As Single
    Private _columnPosition As Single
    Private _columnStep As Single
    Private _waveX(1000000) As Single
    Private _waveY(1000000) As Single
    ''' <summary>
    ''' _imageWidth and _imageHeight start equal to this bitmap's 16 by 4 size, but they are
    ''' separate fields, so replacing the bitmap does not change them.
    ''' </summary>
    Private _sourceImage3 As New System.Drawing.Bitmap(16, 4, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _imageWidth As Byte = 16
    Private _imageHeight As Byte = 4
    ''' <summary>
    ''' _offsetX3 and _deltaX start at 1 while _offsetY4 and _deltaY start at 0, so the horizontal
    ''' and vertical values begin out of step.
    ''' </summary>
    Private _offsetX3 As Integer = 1
    Private _deltaX As Integer = 1
    Private _offsetY4 As Integer
    Private _deltaY As Integer
    Private _counter As Integer
    ''' <summary>
    ''' Same 16 by 4 layout as _sourceImage3, with its own width and height fields and with both
    ''' deltas starting at 1.
    ''' </summary>
    Private _sourceImage2 As New System.Drawing.Bitmap(16, 4, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Private _imageWidth2 As Byte = 16
    Private _imageHeight2 As Byte = 4
    Private _deltaX2 As Integer = 1
    Private _deltaY2 As Integer = 1
    Private _sourceX As Integer
    Private _sourceY As Integer
    Private _sourceIndex As Integer
    Private _fileCounter As Byte
    Private _fileIndex As Byte
    Private _loadedFrame As New System.Drawing.Bitmap(16, 4, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    ''' <summary>
    ''' 1,001 Byte slots, each limited to 0 through 255.
    ''' </summary>
    Private _variantIndexes(1000) As Byte
    Private _currentPosition As Short
    Private _rowBitmap As New System.Drawing.Bitmap(128, 32, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    ''' <summary>
    ''' The family name comes from Localizer.GetString at construction; if GDI+ cannot find that
    ''' family it substitutes a default one rather than failing, and the 10 point bold style set
    ''' here is independent of _fontStyle, which starts as Regular.
    ''' </summary>
    Private _textFont As New System.Drawing.Font(Localizer.GetString("k^WPR^"), 10.0F, System.Drawing.FontStyle.Bold)
    Private _fontStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular

    ''' <summary>
    ''' By the time InitializeComponent runs, every field initializer above has finished, including
    ''' each New Bitmap, the large arrays and the localized strings, so control setup can already
    ''' use them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method when only user code is being
    ''' debugged.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even when disposing the components container
        ' throws.
        Try
            ' disposing is False on the finalizer path, where other managed objects may already be
            ' finalized, so the container is touched only on an explicit Dispose; this method
            ' never disposes the Bitmap fields created with New.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form dispose releases the window handle and the child controls it owns.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
