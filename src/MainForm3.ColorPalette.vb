' Draws the colour previews for the current panel when the form loads, and handles the controls
' that pick colours and images for that panel. RenderPalette seeds the colour dialogs and the
' per-slot channel arrays from the saved settings colours. It then reads _colorTones(panel) and
' draws a 192 by 24 strip for the background boxes and a swatch bitmap for nine picture boxes.
' PickColorFromPreview reads a pixel back from that strip into EffectColorDialog, and
' PickCustomColor opens the same dialog, so both feed one colour. Both of them start
' AutoRefreshTimer, and the remaining handlers show dialogs, store an image path per panel or show
' the form.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Persia

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form
    
    
#Region "Declarations"

    'براي ذخيره‌سازي رنگ انتخاب شده

    'براي مشخص كردن پالت هر يك از پنل‌ها

    'براي ذخيره‌سازي رنگ - براي Pencil

    'براي ذخيره سازي نوع پس زمينه پنل هاي روي بوم و پس زمينه پنل اصلي

    'Panel:        0 = Single Color
    '              1 = Sharpe Color

    'براي ذخيره آدرس عكسي كه به پس زمينه پنل اختصاص داده شده



    ''''''''''''''''''''
    ' For Automation  '
    ''''''''''''''''''''

    ' 0 = Loading
    ' 1 = Recording
    ' 2 = Playing

    'براي ذخيره تعداد آخرين خط ضبط شده
#End Region

    
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Background Change                                                                                                          '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub RenderPalette(ByVal d As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Select the color for brush to panel pallete
        LineColorDialog.Color = WindowsApplication1.Settings1.Default.color1

        ' Save the color as backup - PENCIL
        _cellFlagsA(_selectedSlot) = WindowsApplication1.Settings1.Default.color1.R
        ' _cellFlagsA receives the red channel and these two lines store green and blue, all at
        ' the same _selectedSlot index, so the slot's colour can be rebuilt from the three arrays.
        _cellFlagsB(_selectedSlot) = WindowsApplication1.Settings1.Default.color1.G
        _blueLevels(_selectedSlot) = WindowsApplication1.Settings1.Default.color1.B

        ' Set the background of [PC Selected]
        ShadowColorDialog.Color = Color.Black

        ' Indicatior for Single Color
        TextColorDialog.Color = WindowsApplication1.Settings1.Default.color1

        ' Set the color for panel on canvase and also main panel.
        EffectColorDialog.Color = WindowsApplication1.Settings1.Default.color1

        ' Logo#3 transparent
        PreviewColorDialog.Color = Color.Black

        ' To save changes
        _colorPalette(_selectedSlot) = Color.Black

        ' Disabled the timer - if any
        BlinkTimer.Enabled = False

        ' Each bitmap is 192 by 24 pixels with 24-bit RGB and no alpha. Every later block
        ' allocates a fresh db before drawing, so a bitmap already given to some boxes is never
        ' drawn over by the next block.
        Dim db As New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim dbB As New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim dbC As New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

        ''''''''''''''''''''
        ' For Main Panel   '
        '''''''''''''''''''' 
        
        ' Single Color  '
        ''''''''''''''''''
        If (_colorTones(panel) = 0) Then

            ' Mode 0 splits again: PanelIsColor chooses between a red rendering (False) and a grey
            ' or white rendering (True), and _boolRowValuesA chooses a gradient over a solid fill.
            If (PanelIsColor(panel) = False) Then
                If (_boolRowValuesA(panel) = True) Then
                   
                    ' Red ramp across the whole strip: source value x runs 64 to 255 and lands at
                    ' column x - 64. For example, x = 64 gives column 0 with red 64, and x = 255
                    ' gives column 191 with red 255, so all 192 columns are covered.
                    Dim y As Short
                    For y = 0 To 23
                        Dim x As Short
                        For x = 64 To 255
                            Dim cc As Color = Color.FromArgb(x, 0, 0)
                            db.SetPixel(x - 64, y, cc)
                        Next
                    Next

                    ' In every mode, EffectTimer2 is switched on when a gradient strip is drawn
                    ' and off when a solid strip is drawn.
                    EffectTimer2.Enabled = True

                Else
                    
                    ' Only columns 96 to 191, the right half of the strip, are painted with
                    ' color1; columns 0 to 95 are not written by this loop.
                    Dim y As Short
                    For y = 0 To 23
                        Dim x As Short
                        For x = 96 To 191
                            db.SetPixel(x, y, WindowsApplication1.Settings1.Default.color1)
                        Next
                    Next

                    EffectTimer2.Enabled = False

                End If
            Else
                ' This branch mirrors the one above, but uses grey in place of red and white in
                ' place of color1.
                If (_boolRowValuesA(panel) = True) Then
                    
                    Dim y As Short
                    For y = 0 To 23
                        Dim x As Short
                        For x = 64 To 255
                            ' Equal red, green and blue give a grey ramp, from (64,64,64) at
                            ' column 0 up to (255,255,255) at column 191.
                            Dim cc As Color = Color.FromArgb(x, x, x)
                            db.SetPixel(x - 64, y, cc)
                        Next
                    Next

                    EffectTimer2.Enabled = True

                Else
                    
                    Dim y As Short
                    For y = 0 To 23
                        Dim x As Short
                        For x = 96 To 191
                            db.SetPixel(x, y, Color.White)
                        Next
                    Next

                    EffectTimer2.Enabled = False

                End If
            End If
            ' Both background boxes are given the same Bitmap object, not two copies.
            BackColorBox.Image = db
            BackgroundColorBox.Image = db
        End If

        ' Sharpe Color  '
        ''''''''''''''''''
        db = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbB = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbC = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        ' Mode 1 works with four colours: black, color1, color2, and a fourth colour dz made by
        ' adding color1 and color2 channel by channel.
        If (_colorTones(panel) = 1) Then

            Dim az, bz, cz As Color

            az = Color.Black
            bz = WindowsApplication1.Settings1.Default.color1
            cz = WindowsApplication1.Settings1.Default.color2

            ' The channels are held in Short variables, so a sum of two bytes (up to 510) fits
            ' before it is clamped.
            Dim qxw, rxw, sxw As Short

            Dim q, r, s As Short
            q = WindowsApplication1.Settings1.Default.color1.R
            r = WindowsApplication1.Settings1.Default.color1.G
            s = WindowsApplication1.Settings1.Default.color1.B


            Dim qx, rx, sx As Short
            qx = WindowsApplication1.Settings1.Default.color2.R
            rx = WindowsApplication1.Settings1.Default.color2.G
            sx = WindowsApplication1.Settings1.Default.color2.B

            ' Example: color1 red 200 plus color2 red 100 gives 300, which the next lines cut to
            ' 255. Red 40 plus red 60 stays at 100.
            qxw = q + qx
            rxw = r + rx
            sxw = s + sx

            ' The clamp keeps every channel within 0 to 255, which Color.FromArgb needs. Without
            ' it, any sum above 255 would throw.
            If (qxw > 255) Then qxw = 255
            If (rxw > 255) Then rxw = 255
            If (sxw > 255) Then sxw = 255

            Dim dz As Color
            dz = Color.FromArgb(qxw, rxw, sxw)

            ' Gradient form of mode 1: rows 0 to 11 hold the red ramp and rows 12 to 23 hold a
            ' green ramp, both mapped with the same x - 64 column offset.
            If (_boolRowValuesA(panel) = True) Then
                
                Dim y, x As Short
                For y = 0 To 11
                    For x = 64 To 255
                        Dim cc As Color = Color.FromArgb(x, 0, 0)
                        db.SetPixel(x - 64, y, cc)
                    Next
                Next
                For y = 12 To 23
                    For x = 64 To 255
                        Dim cc As Color = Color.FromArgb(0, x, 0)
                        db.SetPixel(x - 64, y, cc)
                    Next
                Next

                EffectTimer2.Enabled = True
            Else
                
                ' Solid form of mode 1: four bands 48 columns wide, in the order black, color1,
                ' color2 and the summed colour. Together they cover columns 0 to 191.
                Dim y, x As Short
                For y = 0 To 23
                    For x = 0 To 47
                        db.SetPixel(x, y, az)
                    Next
                Next
                For y = 0 To 23
                    For x = 48 To 95
                        db.SetPixel(x, y, bz)
                    Next
                Next
                For y = 0 To 23
                    For x = 96 To 143
                        db.SetPixel(x, y, cz)
                    Next
                Next
                For y = 0 To 23
                    For x = 144 To 191
                        db.SetPixel(x, y, dz)
                    Next
                Next

                EffectTimer2.Enabled = False
            End If
            BackColorBox.Image = db
            BackgroundColorBox.Image = db
        End If

        ' 3D FX
        ''''''''

        db = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbB = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbC = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)


        '' ++++ The boom of FX ++++ '''''
        If (_colorTones(panel) = 2) Then


            ' Mode 2 uses a fixed set of colours: the six primaries and secondaries plus white,
            ' with az in the first slot.
            Dim az, zz, zy, zx, zlp, zpo, dlp, zll As Color

            ' For Auto 3D Effect
            zz = Color.Red
            zy = Color.Lime
            zx = Color.Blue
            zlp = Color.Yellow
            zpo = Color.Magenta
            dlp = Color.Cyan
            zll = Color.White


            ' Gradient form of mode 2: three bands 8 rows high, holding red, green and blue ramps
            ' from top to bottom, each over columns 0 to 191.
            If (_boolRowValuesA(panel) = True) Then
               
                Dim y, x As Short

                ' Loop for Red Color
                For y = 0 To 7
                    For x = 64 To 255
                        Dim cc As Color = Color.FromArgb(x, 0, 0)
                        db.SetPixel(x - 64, y, cc)
                    Next
                Next

                ' Loop for Green Color
                For y = 8 To 15

                    For x = 64 To 255
                        Dim cc As Color = Color.FromArgb(0, x, 0)
                        db.SetPixel(x - 64, y, cc)
                    Next
                Next

                ' Loop for Blue Color
                For y = 16 To 23
                    For x = 64 To 255
                        Dim cc As Color = Color.FromArgb(0, 0, x)
                        db.SetPixel(x - 64, y, cc)
                    Next
                Next

                ' In this branch the boxes are given the image here, and the same bitmap is
                ' assigned to them again after the End If below.
                BackColorBox.Image = db
                BackgroundColorBox.Image = db

                EffectTimer2.Enabled = True


            Else


                ' Solid form of mode 2: eight bands 24 columns wide, left to right az, red, lime,
                ' blue, yellow, magenta, cyan and white. 8 times 24 gives exactly the 192 columns.
                Dim y, x As Short


                ' Loop for Auto FX Effect
                For y = 0 To 23
                    For x = 0 To 23
                        db.SetPixel(x, y, az)
                    Next
                Next

                ' Loop for Red Color
                For y = 0 To 23
                    For x = 24 To 47
                        db.SetPixel(x, y, zz)
                    Next
                Next

                For y = 0 To 23
                    For x = 48 To 71
                        db.SetPixel(x, y, zy)
                    Next
                Next

                For y = 0 To 23
                    For x = 72 To 95
                        db.SetPixel(x, y, zx)
                    Next
                Next

                For y = 0 To 23
                    For x = 96 To 119
                        db.SetPixel(x, y, zlp)
                    Next
                Next

                For y = 0 To 23
                    For x = 120 To 143
                        db.SetPixel(x, y, zpo)
                    Next
                Next

                For y = 0 To 23
                    For x = 144 To 167
                        db.SetPixel(x, y, dlp)
                    Next
                Next

                For y = 0 To 23
                    For x = 168 To 191
                        db.SetPixel(x, y, zll)
                    Next
                Next

                EffectTimer2.Enabled = False

            End If
            BackColorBox.Image = db
            BackgroundColorBox.Image = db
        End If

        ''''''''''''''''''''
        ' Screen Simulator'
        ''''''''''''''''''''

        db = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbB = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbC = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)


        ' Mode 3 does not look at _boolRowValuesA. It always draws the three-band RGB gradient and
        ' always enables EffectTimer2.
        If (_colorTones(panel) = 3) Then
            

            ' The same band layout as the mode 2 gradient: rows 0 to 7 red, 8 to 15 green, 16 to
            ' 23 blue, each ramping from 64 at column 0 to 255 at column 191.
            Dim y, x As Short

            ' Loop for Red Color
            For y = 0 To 7
                For x = 64 To 255
                    Dim cc As Color = Color.FromArgb(x, 0, 0)
                    db.SetPixel(x - 64, y, cc)
                Next
            Next

            ' Loop for Green Color
            For y = 8 To 15

                For x = 64 To 255
                    Dim cc As Color = Color.FromArgb(0, x, 0)
                    db.SetPixel(x - 64, y, cc)
                Next
            Next

            ' Loop for Blue Color
            For y = 16 To 23
                For x = 64 To 255
                    Dim cc As Color = Color.FromArgb(0, 0, x)
                    db.SetPixel(x - 64, y, cc)
                Next
            Next

            BackColorBox.Image = db
            BackgroundColorBox.Image = db

            EffectTimer2.Enabled = True

        End If

        ''''''''''''''
        ' Swatches
        ''''''''''''''

        db = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbB = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbC = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)


        ' Swatch section: it checks the same _colorTones(panel) value again and draws only into
        ' the top 16 rows of a fresh bitmap. For mode 0, only a 64 by 16 block in the top-left
        ' corner is filled with color1.
        If (_colorTones(panel) = 0) Then

            Dim x, y As Short
            For x = 0 To 63
                For y = 0 To 15
                    db.SetPixel(x, y, WindowsApplication1.Settings1.Default.color1)
                Next
            Next

            ' All nine picture boxes receive one shared Bitmap instance, so drawing on the image
            ' of any one of them would change what all nine show.
            ColorPictureBox.Image = db
            IconPictureBox.Image = db
            ThumbnailPictureBox.Image = db
            LogoPictureBox.Image = db
            SwatchTwo.Image = db
            SwatchThree.Image = db
            SwatchOne.Image = db
            PreviewPictureBox.Image = db
            SwatchFour.Image = db

        End If


        ' In mode 1 the swatch needs the same four colours as the background strip, so the channel
        ' sum and clamp are worked out again here.
        If _colorTones(panel) = 1 Then

            Dim az, bz, cz As Color

            az = Color.Black
            bz = WindowsApplication1.Settings1.Default.color1
            cz = WindowsApplication1.Settings1.Default.color2

            Dim qxw, rxw, sxw As Short

            Dim q, r, s As Short
            q = WindowsApplication1.Settings1.Default.color1.R
            r = WindowsApplication1.Settings1.Default.color1.G
            s = WindowsApplication1.Settings1.Default.color1.B


            Dim qx, rx, sx As Short
            qx = WindowsApplication1.Settings1.Default.color2.R
            rx = WindowsApplication1.Settings1.Default.color2.G
            sx = WindowsApplication1.Settings1.Default.color2.B

            ' The same clamp rule applies here: for example, green 180 plus green 120 gives 300,
            ' which becomes 255.
            qxw = q + qx
            rxw = r + rx
            sxw = s + sx

            If (qxw > 255) Then qxw = 255
            If (rxw > 255) Then rxw = 255
            If (sxw > 255) Then sxw = 255

            Dim dz As Color
            dz = Color.FromArgb(qxw, rxw, sxw)

            Dim y, x As Short
            ' Four bands 32 columns wide run in the reverse order of the background strip: summed
            ' colour, color2, color1, black. Columns 128 to 191 and rows 16 to 23 are left
            ' unpainted.
            For y = 0 To 15
                For x = 0 To 31
                    db.SetPixel(x, y, dz)
                Next
                For x = 32 To 63
                    db.SetPixel(x, y, cz)
                Next
                For x = 64 To 95
                    db.SetPixel(x, y, bz)
                Next
                For x = 96 To 127
                    db.SetPixel(x, y, az)
                Next
            Next

            ColorPictureBox.Image = db
            IconPictureBox.Image = db
            ThumbnailPictureBox.Image = db
            LogoPictureBox.Image = db
            SwatchTwo.Image = db
            SwatchThree.Image = db
            SwatchOne.Image = db
            PreviewPictureBox.Image = db
            SwatchFour.Image = db

        End If

        db = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbB = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        dbC = New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)


        ' Mode 2 swatch: eight bands 16 columns wide fill columns 0 to 127. Mode 3 has no swatch
        ' block, so in that mode the picture boxes keep the images they already had.
        If (_colorTones(panel) = 2) Then


            Dim az, zz, zy, zx, zlp, zpo, dlp, zll As Color

            ' For Auto 3D Effect
            zz = Color.Red
            zy = Color.Lime
            zx = Color.Blue
            zlp = Color.Yellow
            zpo = Color.Magenta
            dlp = Color.Cyan
            zll = Color.White

            Dim x, y As Short
            ' These bands run in the reverse order of the mode 2 strip: white, cyan, magenta,
            ' yellow, blue, lime, red and then az.
            For y = 0 To 15
                For x = 0 To 15
                    db.SetPixel(x, y, zll)
                Next
                For x = 16 To 31
                    db.SetPixel(x, y, dlp)
                Next
                For x = 32 To 47
                    db.SetPixel(x, y, zpo)
                Next
                For x = 48 To 63
                    db.SetPixel(x, y, zlp)
                Next
                For x = 64 To 79
                    db.SetPixel(x, y, zx)
                Next
                For x = 80 To 95
                    db.SetPixel(x, y, zy)
                Next
                For x = 96 To 111
                    db.SetPixel(x, y, zz)
                Next
                For x = 112 To 127
                    db.SetPixel(x, y, az)
                Next
            Next


            ' As in the other modes, a single bitmap is shared by all nine swatch boxes.
            ColorPictureBox.Image = db
            IconPictureBox.Image = db
            ThumbnailPictureBox.Image = db
            LogoPictureBox.Image = db
            SwatchTwo.Image = db
            SwatchThree.Image = db
            SwatchOne.Image = db
            PreviewPictureBox.Image = db
            SwatchFour.Image = db

        End If

    End Sub


    
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Select a color for brush = [PC Selected]
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub PickColorFromPreview(ByVal d As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BackColorBox.MouseDown
        
        ' The bitmap made here is replaced straight away by the box's current image. The pixel is
        ' read from the image that RenderPalette last assigned to BackColorBox.
        Dim db As New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

        ' Assigning an Image to a Bitmap variable works only when the stored image really is a
        ' Bitmap. RenderPalette always stores Bitmap objects in this box.
        db = BackColorBox.Image
        ' The box stretches its 192 by 24 image, so the mouse position is scaled to the image.
        ' A box with no image fails on Nothing.
        Dim picked As Color = db.GetPixel(e.X * db.Width \ BackColorBox.Width, e.Y * db.Height \ BackColorBox.Height)
        ' For example, a box 384 pixels wide clicked at X = 200 reads image column 200 * 192 \ 384
        ' = 100. The colour taken from there becomes EffectColorDialog's colour, the same dialog
        ' the load handler seeded from color1 and PickCustomColor shows.
        EffectColorDialog.Color = picked
        AutoRefreshTimer.Enabled = True 'To be easily change while MouseDown

        ' Do not enable recording while the changes apply when choosing a template
        If (_cellKinds(panel, _currentPage2, _selectedSlot) = 1) Then

        End If

    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Background Change                                                                                                          '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub OnFirstSwatchClicked(ByVal d As Object, ByVal e As System.EventArgs)
        
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Background Change                                                                                                          '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub OnSecondSwatchClicked(ByVal d As Object, ByVal e As System.EventArgs)
        
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Background Change                                                                                                          '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub OnThirdSwatchClicked(ByVal d As Object, ByVal e As System.EventArgs)
        
    End Sub

    
    ''''''''''''''''''''''''''
    ' Background Box        '
    ''''''''''''''''''''''''''

    Private Sub PickCustomColor(ByVal d As Object, ByVal e As System.EventArgs) Handles BackColorButton.Click
       
        ' Show the colorDialog for main panel and other which is on canvase.
        EffectColorDialog.ShowDialog()
        ' The dialog's result is not checked, so the timer starts whether the user presses OK or
        ' Cancel. After Cancel, EffectColorDialog keeps its previous colour.
        AutoRefreshTimer.Enabled = True

    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Selected Pallaete Color for draw on Canvase '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub OnFourthSwatchClicked(ByVal d As Object, ByVal e As System.EventArgs)
        
    End Sub


    ''''''''''''''''''''''''''
    ' Background Box        '
    ''''''''''''''''''''''''''

    Private Sub PickSecondaryColor(ByVal d As Object, ByVal e As System.EventArgs)

        ' Show the colorDialog for main panel and other which is on canvase.
        TextColorDialog.ShowDialog()

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Photo Transparent                                                                                                         '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub SelectPanelImage(ByVal d As Object, ByVal e As System.EventArgs)

        ' Jump to choosing photo
        If ImageOpenDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            
            ' The path is stored per panel, and only when the user confirms. On Cancel the panel's
            ' earlier path is left unchanged.
            _filePaths(panel) = ImageOpenDialog.FileName
        Else

        End If
        
    End Sub


    ''''''''''''''''''''''''''
    ' Main Window Show       '
    ''''''''''''''''''''''''''

    Private Sub ShowFromFirstMenu(ByVal d As Object, ByVal e As System.EventArgs)

        ' Show the main form
        Me.Show()

    End Sub

    ''' <summary>
    ''' Does the same as ShowFromFirstMenu. None of these five Show handlers has a Handles clause,
    ''' so each one runs only when it is attached to an event with AddHandler.
    ''' </summary>
    Private Sub ShowFromSecondMenu(ByVal d As Object, ByVal e As System.EventArgs)

        ' Show the main form
        Me.Show()

    End Sub

    Private Sub ShowFromThirdMenu(ByVal d As Object, ByVal e As System.EventArgs)

        ' Show the main form
        Me.Show()

    End Sub

    Private Sub ShowFromFourthMenu(ByVal d As Object, ByVal e As System.EventArgs)

        ' Show the main form
        Me.Show()

    End Sub

    Private Sub ShowFromFifthMenu(ByVal d As Object, ByVal e As System.EventArgs)

        ' Show the main form
        Me.Show()

    End Sub

End Class
