Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Composites each of channels 1 to 10 onto the buffer picked by _renderMode. Each channel's
    ''' rectangle is taken from the edge arrays at panel and _currentPage2. Afterwards each frame
    ''' counter advances and restarts once it runs past its frame count.
    ''' </summary>
    Public Sub RenderTileLayers()


        Dim bk As Bitmap


        ' Mode 0 draws into _primaryData, and modes 1 to 3 draw into _secondaryData, _bufferC and
        ' _bufferD. Any other mode draws nothing and skips the counter checks, but still sets
        ' _isComplete.
        If _renderMode = 0 Then


            ' _frameIndex3 is a field, so its current channel is visible to ProcessStrips while it
            ' runs, and it holds 11 after the loop. Channels run 1 to 10, so index 0 of
            ' _flagTable, _countsPerSlot and the per-channel arrays is not used here.
            For _frameIndex3 = 1 To 10  'se recorren estos canales: mouth, highlight

                ' ProcessStrips is called only while the channel still has frames left to show.
                If _flagTable(_frameIndex3) <= _countsPerSlot(_frameIndex3) Then
                    'entonces se van a aplicar los frames de estos canales 
                    ProcessStrips()  'recuperas el ancho y el alto, así como los indicadores de ancho y alto
                    If _hasPage Then 'si está activo el ajuste, se hace el ajuste

                        ' Each channel reads entry 0 of its own slot array, so that entry must
                        ' hold a bitmap before this runs.
                        If _frameIndex3 = 1 Then bk = Slot1Images(0) 'mouth
                        If _frameIndex3 = 2 Then bk = Slot2Images(0) 'highlights
                        If _frameIndex3 = 3 Then bk = Slot3Images(0) 'pits
                        If _frameIndex3 = 4 Then bk = Slot4Images(0) 'talent
                        If _frameIndex3 = 5 Then bk = Slot5Images(0) 'special
                        If _frameIndex3 = 6 Then bk = Slot6Images(0) 'incidences
                        If _frameIndex3 = 7 Then bk = Slot7Images(0) 'indicators
                        If _frameIndex3 = 8 Then bk = Slot8Images(0) 'incidences smeas
                        If _frameIndex3 = 9 Then bk = Slot9Images(0) 'pases
                        If _frameIndex3 = 10 Then bk = Slot10Images(0) 'Lines clasifier

                        'Aquí tendré el frame del canal en background
                        'desde acá inicia el paso de esta información para crear la imagen .
                        'de procesamiento 


                        Dim _x1 As Integer = 0
                        Dim _y1 As Integer = 0
                        Dim items As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
                        Dim rec As System.Drawing.Rectangle = New Rectangle(0, 0, bk.Width, bk.Height)
                        ' Locking as Format24bppRgb gives 3 bytes per pixel in blue, green, red
                        ' order, which the 3-byte stepping below relies on.
                        Dim tileData As System.Drawing.Imaging.BitmapData = bk.LockBits(rec, Imaging.ImageLockMode.ReadWrite, items)
                        Dim ptr As IntPtr = tileData.Scan0
                        ' A locked 24bpp row is padded to a multiple of 4 bytes, and at 3 bytes
                        ' per pixel that padding equals Width Mod 4. So this is the full stride
                        ' times the height. Example: width 10 gives 30 + 2 = 32 bytes per row, so
                        ' a 10x5 image is 160 bytes.
                        Dim bytes As Integer = (bk.Width * bk.Height * 3) + (bk.Width Mod 4) * bk.Height ' se leen los bytes
                        Dim values(bytes - 1) As Byte
                        System.Runtime.InteropServices.Marshal.Copy(ptr, values, 0, bytes) 'se copian en values 
                        System.Runtime.InteropServices.Marshal.Copy(values, 0, ptr, bytes)
                        bk.UnlockBits(tileData)

                        Dim w_y0 As Integer = 0
                        Dim w_x0 As Integer = 0

                        ' The right edge is exclusive and becomes the offset of the last byte
                        ' before it. Example: right edge 20 gives 59, the last byte of pixel 19.
                        Dim y1 As Integer = _rightEdge(panel, _currentPage2, _frameIndex3) * 3 - 1
                        ' Rows run from _originY to _bottomEdge - 1, so the bottom edge is
                        ' exclusive. The row count must not exceed the image height, and unlike
                        ' the left edge, _originY is not clamped.
                        Dim y2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                        ' A negative left edge is clamped to 0 and written back into the array.
                        ' The stored value stays changed for later calls and for every other path
                        ' that reads it.
                        If _leftEdge(panel, _currentPage2, _frameIndex3) < 0 Then _leftEdge(panel, _currentPage2, _frameIndex3) = 0


                        'para y es todo lo que se encuentra en base 0 y en base 1 serán las ordenadas de lin 1 o proyeccion en y.

                        For g As Integer = _originY(panel, _currentPage2, _frameIndex3) To y2  'desde aquí serán la ordenada de mi tobog


                            ' t is a byte offset within the destination row and steps one pixel (3
                            ' bytes) at a time. The span from left edge to right edge must not
                            ' exceed the image width, or the reads spill into the next source row
                            ' and past the end of values.
                            For t As Integer = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To y1 Step 3


                                ' The source offset is the row times Width*3, plus the column
                                ' bytes and accumulated padding held in w_x0. The image is always
                                ' read from its own top-left corner, wherever the target rectangle
                                ' starts.
                                Dim i As Integer = ((w_x0 + (w_y0 * bk.Width * 3))) 'aquí se debe buscar el punto i, que es equivalente a x,y

                                ' A pure black pixel (all three bytes zero) is skipped. Black
                                ' therefore acts as transparent and the background underneath
                                ' stays.
                                If values(i + 0) > 0 Or values(i + 1) > 0 Or values(i + 2) > 0 Then
                                    'hay componentes significativas en ese punto
                                    Dim fg As Integer = (t + (g * _sourceBitmap.Width * 3))
                                    _primaryData(fg + 0) = values(i + 0) 'aquí se pone las componentes te rojo y verde y azul para el punto en mi background
                                    _primaryData(fg + 1) = values(i + 1)
                                    _primaryData(fg + 2) = values(i + 2)
                                    'se ha llenado un punto de las areas  .
                                End If


                                w_x0 = w_x0 + 3

                            Next

                            w_y0 = w_y0 + 1
                            ' Each finished source row adds Width Mod 4 padding bytes, so the next
                            ' row starts past all the padding so far. Example: with width 10, row
                            ' 2 starts w_x0 at 4. Pixel 1 of that row then lands at 2*30 + 4 + 3 =
                            ' 67, which is 2*32 + 3.
                            w_x0 = (bk.Width Mod 4) * w_y0

                        Next 'g
                        ' The counter advances only after a frame was drawn. When ProcessStrips
                        ' leaves _hasPage False, the channel keeps its frame number and is tried
                        ' again on the next call.
                        _flagTable(_frameIndex3) += 1


                    End If
                End If


                ' Counters are 1-based. With 5 frames the channel draws at 1 to 5, reaches 6 here,
                ' and may be reset to 1. If _activeFlags is False the counter stays above the
                ' count, and the channel draws nothing until something else resets it.
                If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then 'si se ha excedido de lo que puede mostrar el canal
                    If _activeFlags(panel, _currentPage2, _frameIndex3) = True Then '' aplica para los canales que pueden perder el control y ser deshabilitados
                        'lo que hace es saber si el canal pierde el control y es deshabilitado
                        If _boolGrid01(panel, _currentPage2, _frameIndex3) = True Then 'el canal repite la animación
                            ' In repeat mode the restart waits until _currentMark - _currentStep
                            ' exceeds the frame count, and the channel draws nothing meanwhile.
                            If (_currentMark - _currentStep) > _countsPerSlot(_frameIndex3) Then _flagTable(_frameIndex3) = 1  'si la duración de la animación es mayor que el limite se borra la animación
                        Else 'la animación no está en modo de repetición
                            ' Without repeat mode the counter goes back to 1 as soon as it passes
                            ' the count.
                            If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then
                                If _boolGrid01(panel, _currentPage2, _frameIndex3) = False Then _flagTable(_frameIndex3) = 1
                                'la animación ha llegado al límite de la repetición
                            End If
                        End If
                    End If
                End If


            Next

        End If


        ' Same steps as mode 0, but the pixels go to _secondaryData, which must share the same row
        ' layout of _sourceBitmap.Width*3 bytes.
        If _renderMode = 1 Then


            For _frameIndex3 = 1 To 10  'se recorren estos canales: mouth, highlight

                If _flagTable(_frameIndex3) <= _countsPerSlot(_frameIndex3) Then
                    'entonces se van a aplicar los frames de estos canales 
                    ProcessStrips()  'recuperas el ancho y el alto, así como los indicadores de ancho y alto
                    If _hasPage Then 'si está activo el ajuste, se hace el ajuste

                        If _frameIndex3 = 1 Then bk = Slot1Images(0) 'mouth
                        If _frameIndex3 = 2 Then bk = Slot2Images(0) 'highlights
                        If _frameIndex3 = 3 Then bk = Slot3Images(0) 'pits
                        If _frameIndex3 = 4 Then bk = Slot4Images(0) 'talent
                        If _frameIndex3 = 5 Then bk = Slot5Images(0) 'special
                        If _frameIndex3 = 6 Then bk = Slot6Images(0) 'incidences
                        If _frameIndex3 = 7 Then bk = Slot7Images(0) 'indicators
                        If _frameIndex3 = 8 Then bk = Slot8Images(0) 'incidences smeas
                        If _frameIndex3 = 9 Then bk = Slot9Images(0) 'pases
                        If _frameIndex3 = 10 Then bk = Slot10Images(0) 'Lines clasifier

                        'Aquí tendré el frame del canal en background
                        'desde acá inicia el paso de esta información para crear la imagen .
                        'de procesamiento 


                        Dim _x1 As Integer = 0
                        Dim _y1 As Integer = 0
                        Dim items As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
                        Dim rec As System.Drawing.Rectangle = New Rectangle(0, 0, bk.Width, bk.Height)
                        Dim tileData As System.Drawing.Imaging.BitmapData = bk.LockBits(rec, Imaging.ImageLockMode.ReadWrite, items)
                        Dim ptr As IntPtr = tileData.Scan0
                        Dim bytes As Integer = (bk.Width * bk.Height * 3) + (bk.Width Mod 4) * bk.Height ' se leen los bytes
                        Dim values(bytes - 1) As Byte
                        System.Runtime.InteropServices.Marshal.Copy(ptr, values, 0, bytes) 'se copian en values 
                        System.Runtime.InteropServices.Marshal.Copy(values, 0, ptr, bytes)
                        bk.UnlockBits(tileData)

                        Dim w_y0 As Integer = 0
                        Dim w_x0 As Integer = 0

                        Dim y1 As Integer = _rightEdge(panel, _currentPage2, _frameIndex3) * 3 - 1
                        Dim y2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                        If _leftEdge(panel, _currentPage2, _frameIndex3) < 0 Then _leftEdge(panel, _currentPage2, _frameIndex3) = 0


                        'para y es todo lo que se encuentra en base 0 y en base 1 serán las ordenadas de lin 1 o proyeccion en y.

                        For g As Integer = _originY(panel, _currentPage2, _frameIndex3) To y2  'desde aquí serán la ordenada de mi tobog


                            For t As Integer = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To y1 Step 3


                                Dim i As Integer = ((w_x0 + (w_y0 * bk.Width * 3))) 'aquí se debe buscar el punto i, que es equivalente a x,y

                                If values(i + 0) > 0 Or values(i + 1) > 0 Or values(i + 2) > 0 Then
                                    'hay componentes significativas en ese punto
                                    Dim fg As Integer = (t + (g * _sourceBitmap.Width * 3))
                                    _secondaryData(fg + 0) = values(i + 0) 'aquí se pone las componentes te rojo y verde y azul para el punto en mi background
                                    _secondaryData(fg + 1) = values(i + 1)
                                    _secondaryData(fg + 2) = values(i + 2)
                                    'se ha llenado un punto de las areas  .
                                End If


                                w_x0 = w_x0 + 3

                            Next

                            w_y0 = w_y0 + 1
                            w_x0 = (bk.Width Mod 4) * w_y0

                        Next 'g
                        _flagTable(_frameIndex3) += 1


                    End If
                End If


                If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then 'si se ha excedido de lo que puede mostrar el canal
                    If _activeFlags(panel, _currentPage2, _frameIndex3) = True Then '' aplica para los canales que pueden perder el control y ser deshabilitados
                        'lo que hace es saber si el canal pierde el control y es deshabilitado
                        If _boolGrid01(panel, _currentPage2, _frameIndex3) = True Then 'el canal repite la animación
                            If (_currentMark - _currentStep) > _countsPerSlot(_frameIndex3) Then _flagTable(_frameIndex3) = 1  'si la duración de la animación es mayor que el limite se borra la animación
                        Else 'la animación no está en modo de repetición
                            If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then
                                If _boolGrid01(panel, _currentPage2, _frameIndex3) = False Then _flagTable(_frameIndex3) = 1
                                'la animación ha llegado al límite de la repetición
                            End If
                        End If
                    End If
                End If


            Next

        End If

        ' Same steps as mode 0, but the pixels go to _bufferC, using the same packed row layout.
        If _renderMode = 2 Then

            For _frameIndex3 = 1 To 10  'se recorren estos canales: mouth, highlight

                If _flagTable(_frameIndex3) <= _countsPerSlot(_frameIndex3) Then
                    'entonces se van a aplicar los frames de estos canales 
                    ProcessStrips()  'recuperas el ancho y el alto, así como los indicadores de ancho y alto
                    If _hasPage Then 'si está activo el ajuste, se hace el ajuste

                        If _frameIndex3 = 1 Then bk = Slot1Images(0) 'mouth
                        If _frameIndex3 = 2 Then bk = Slot2Images(0) 'highlights
                        If _frameIndex3 = 3 Then bk = Slot3Images(0) 'pits
                        If _frameIndex3 = 4 Then bk = Slot4Images(0) 'talent
                        If _frameIndex3 = 5 Then bk = Slot5Images(0) 'special
                        If _frameIndex3 = 6 Then bk = Slot6Images(0) 'incidences
                        If _frameIndex3 = 7 Then bk = Slot7Images(0) 'indicators
                        If _frameIndex3 = 8 Then bk = Slot8Images(0) 'incidences smeas
                        If _frameIndex3 = 9 Then bk = Slot9Images(0) 'pases
                        If _frameIndex3 = 10 Then bk = Slot10Images(0) 'Lines clasifier

                        'Aquí tendré el frame del canal en background
                        'desde acá inicia el paso de esta información para crear la imagen .
                        'de procesamiento 


                        Dim _x1 As Integer = 0
                        Dim _y1 As Integer = 0
                        Dim items As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
                        Dim rec As System.Drawing.Rectangle = New Rectangle(0, 0, bk.Width, bk.Height)
                        Dim tileData As System.Drawing.Imaging.BitmapData = bk.LockBits(rec, Imaging.ImageLockMode.ReadWrite, items)
                        Dim ptr As IntPtr = tileData.Scan0
                        Dim bytes As Integer = (bk.Width * bk.Height * 3) + (bk.Width Mod 4) * bk.Height ' se leen los bytes
                        Dim values(bytes - 1) As Byte
                        System.Runtime.InteropServices.Marshal.Copy(ptr, values, 0, bytes) 'se copian en values 
                        System.Runtime.InteropServices.Marshal.Copy(values, 0, ptr, bytes)
                        bk.UnlockBits(tileData)

                        Dim w_y0 As Integer = 0
                        Dim w_x0 As Integer = 0

                        Dim y1 As Integer = _rightEdge(panel, _currentPage2, _frameIndex3) * 3 - 1
                        Dim y2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                        If _leftEdge(panel, _currentPage2, _frameIndex3) < 0 Then _leftEdge(panel, _currentPage2, _frameIndex3) = 0


                        'para y es todo lo que se encuentra en base 0 y en base 1 serán las ordenadas de lin 1 o proyeccion en y.

                        For g As Integer = _originY(panel, _currentPage2, _frameIndex3) To y2  'desde aquí serán la ordenada de mi tobog


                            For t As Integer = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To y1 Step 3


                                Dim i As Integer = ((w_x0 + (w_y0 * bk.Width * 3))) 'aquí se debe buscar el punto i, que es equivalente a x,y

                                If values(i + 0) > 0 Or values(i + 1) > 0 Or values(i + 2) > 0 Then
                                    'hay componentes significativas en ese punto
                                    Dim fg As Integer = (t + (g * _sourceBitmap.Width * 3))
                                    _bufferC(fg + 0) = values(i + 0) 'aquí se pone las componentes te rojo y verde y azul para el punto en mi background
                                    _bufferC(fg + 1) = values(i + 1)
                                    _bufferC(fg + 2) = values(i + 2)
                                    'se ha llenado un punto de las areas  .
                                End If


                                w_x0 = w_x0 + 3

                            Next

                            w_y0 = w_y0 + 1
                            w_x0 = (bk.Width Mod 4) * w_y0

                        Next 'g
                        _flagTable(_frameIndex3) += 1


                    End If
                End If


                If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then 'si se ha excedido de lo que puede mostrar el canal
                    If _activeFlags(panel, _currentPage2, _frameIndex3) = True Then '' aplica para los canales que pueden perder el control y ser deshabilitados
                        'lo que hace es saber si el canal pierde el control y es deshabilitado
                        If _boolGrid01(panel, _currentPage2, _frameIndex3) = True Then 'el canal repite la animación
                            If (_currentMark - _currentStep) > _countsPerSlot(_frameIndex3) Then _flagTable(_frameIndex3) = 1  'si la duración de la animación es mayor que el limite se borra la animación
                        Else 'la animación no está en modo de repetición
                            If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then
                                If _boolGrid01(panel, _currentPage2, _frameIndex3) = False Then _flagTable(_frameIndex3) = 1
                                'la animación ha llegado al límite de la repetición
                            End If
                        End If
                    End If
                End If


            Next

        End If
        ' Same steps as mode 0, but the pixels go to _bufferD, using the same packed row layout.
        If _renderMode = 3 Then

            For _frameIndex3 = 1 To 10  'se recorren estos canales: mouth, highlight

                If _flagTable(_frameIndex3) <= _countsPerSlot(_frameIndex3) Then
                    'entonces se van a aplicar los frames de estos canales 
                    ProcessStrips()  'recuperas el ancho y el alto, así como los indicadores de ancho y alto
                    If _hasPage Then 'si está activo el ajuste, se hace el ajuste

                        If _frameIndex3 = 1 Then bk = Slot1Images(0) 'mouth
                        If _frameIndex3 = 2 Then bk = Slot2Images(0) 'highlights
                        If _frameIndex3 = 3 Then bk = Slot3Images(0) 'pits
                        If _frameIndex3 = 4 Then bk = Slot4Images(0) 'talent
                        If _frameIndex3 = 5 Then bk = Slot5Images(0) 'special
                        If _frameIndex3 = 6 Then bk = Slot6Images(0) 'incidences
                        If _frameIndex3 = 7 Then bk = Slot7Images(0) 'indicators
                        If _frameIndex3 = 8 Then bk = Slot8Images(0) 'incidences smeas
                        If _frameIndex3 = 9 Then bk = Slot9Images(0) 'pases
                        If _frameIndex3 = 10 Then bk = Slot10Images(0) 'Lines clasifier

                        'Aquí tendré el frame del canal en background
                        'desde acá inicia el paso de esta información para crear la imagen .
                        'de procesamiento 


                        Dim _x1 As Integer = 0
                        Dim _y1 As Integer = 0
                        Dim items As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
                        Dim rec As System.Drawing.Rectangle = New Rectangle(0, 0, bk.Width, bk.Height)
                        Dim tileData As System.Drawing.Imaging.BitmapData = bk.LockBits(rec, Imaging.ImageLockMode.ReadWrite, items)
                        Dim ptr As IntPtr = tileData.Scan0
                        Dim bytes As Integer = (bk.Width * bk.Height * 3) + (bk.Width Mod 4) * bk.Height ' se leen los bytes
                        Dim values(bytes - 1) As Byte
                        System.Runtime.InteropServices.Marshal.Copy(ptr, values, 0, bytes) 'se copian en values 
                        System.Runtime.InteropServices.Marshal.Copy(values, 0, ptr, bytes)
                        bk.UnlockBits(tileData)

                        Dim w_y0 As Integer = 0
                        Dim w_x0 As Integer = 0

                        Dim y1 As Integer = _rightEdge(panel, _currentPage2, _frameIndex3) * 3 - 1
                        Dim y2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                        If _leftEdge(panel, _currentPage2, _frameIndex3) < 0 Then _leftEdge(panel, _currentPage2, _frameIndex3) = 0


                        'para y es todo lo que se encuentra en base 0 y en base 1 serán las ordenadas de lin 1 o proyeccion en y.

                        For g As Integer = _originY(panel, _currentPage2, _frameIndex3) To y2  'desde aquí serán la ordenada de mi tobog


                            For t As Integer = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To y1 Step 3


                                Dim i As Integer = ((w_x0 + (w_y0 * bk.Width * 3))) 'aquí se debe buscar el punto i, que es equivalente a x,y

                                If values(i + 0) > 0 Or values(i + 1) > 0 Or values(i + 2) > 0 Then
                                    'hay componentes significativas en ese punto
                                    Dim fg As Integer = (t + (g * _sourceBitmap.Width * 3))
                                    _bufferD(fg + 0) = values(i + 0) 'aquí se pone las componentes te rojo y verde y azul para el punto en mi background
                                    _bufferD(fg + 1) = values(i + 1)
                                    _bufferD(fg + 2) = values(i + 2)
                                    'se ha llenado un punto de las areas  .
                                End If


                                w_x0 = w_x0 + 3

                            Next

                            w_y0 = w_y0 + 1
                            w_x0 = (bk.Width Mod 4) * w_y0

                        Next 'g
                        _flagTable(_frameIndex3) += 1


                    End If
                End If


                If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then 'si se ha excedido de lo que puede mostrar el canal
                    If _activeFlags(panel, _currentPage2, _frameIndex3) = True Then '' aplica para los canales que pueden perder el control y ser deshabilitados
                        'lo que hace es saber si el canal pierde el control y es deshabilitado
                        If _boolGrid01(panel, _currentPage2, _frameIndex3) = True Then 'el canal repite la animación
                            If (_currentMark - _currentStep) > _countsPerSlot(_frameIndex3) Then _flagTable(_frameIndex3) = 1  'si la duración de la animación es mayor que el limite se borra la animación
                        Else 'la animación no está en modo de repetición
                            If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then
                                If _boolGrid01(panel, _currentPage2, _frameIndex3) = False Then _flagTable(_frameIndex3) = 1
                                'la animación ha llegado al límite de la repetición
                            End If
                        End If
                    End If
                End If


            Next
        End If
        _isComplete = True
    End Sub


    ''' <summary>
    ''' Channels whose _cellKinds entry is 1 are drawn from _previewTile after BuildPreview.
    ''' Channels of kind 2 are drawn after RenderFrame2. Both always go onto _primaryData, whatever
    ''' _renderMode is, with the same stride and edge rules as RenderTileLayers.
    ''' </summary>
    Public Sub RenderOverlayLayers()

        'esta función servirá para poner las imágenes de los canales , que son estáticas o sea que no son animadas .


        Dim bm As Bitmap  'aquí se va a crear una variable de tipo bitmap

        For _frameIndex3 = 1 To 10  'se recorren estos canales: mouth, highlight

            ' Only kind 1 channels are drawn in this loop.
            If _cellKinds(panel, _currentPage2, _frameIndex3) = 1 Then

                If _flagTable(_frameIndex3) <= _countsPerSlot(_frameIndex3) Then
                    'entonces se van a aplicar los frames de estos canales 
                    BuildPreview()  'recuperas el ancho y el alto, así como los indicadores de ancho y alto
                    If _hasPage Then 'si está activo el ajuste, se hace el ajuste

                        ' The pixels read are those of _previewTile as left by BuildPreview.
                        bm = _previewTile
                        'Aquí tendré el frame del canal en background
                        'desde acá inicia el paso de esta información para crear la imagen .
                        'de procesamiento 


                        Dim _x1 As Integer = 0
                        Dim _y1 As Integer = 0
                        Dim items As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
                        Dim rec As System.Drawing.Rectangle = New Rectangle(0, 0, bm.Width, bm.Height)
                        Dim tileData As System.Drawing.Imaging.BitmapData = bm.LockBits(rec, Imaging.ImageLockMode.ReadWrite, items)
                        Dim ptr As IntPtr = tileData.Scan0
                        Dim bytes As Integer = (bm.Width * bm.Height * 3) + (bm.Width Mod 4) * bm.Height ' se leen los bytes
                        Dim values(bytes - 1) As Byte
                        System.Runtime.InteropServices.Marshal.Copy(ptr, values, 0, bytes) 'se copian en values 
                        System.Runtime.InteropServices.Marshal.Copy(values, 0, ptr, bytes)
                        bm.UnlockBits(tileData)

                        Dim w_y0 As Integer = 0
                        Dim w_x0 As Integer = 0

                        Dim y1 As Integer = _rightEdge(panel, _currentPage2, _frameIndex3) * 3 - 1
                        Dim y2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                        If _leftEdge(panel, _currentPage2, _frameIndex3) < 0 Then _leftEdge(panel, _currentPage2, _frameIndex3) = 0


                        'para y es todo lo que se encuentra en base 0 y en base 1 serán las ordenadas de lin 1 o proyeccion en y.

                        For g As Integer = _originY(panel, _currentPage2, _frameIndex3) To y2  'desde aquí serán la ordenada de mi tobog


                            For t As Integer = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To y1 Step 3


                                Dim i As Integer = ((w_x0 + (w_y0 * bm.Width * 3))) 'aquí se debe buscar el punto i, que es equivalente a x,y

                                If values(i + 0) > 0 Or values(i + 1) > 0 Or values(i + 2) > 0 Then
                                    'hay componentes significativas en ese punto
                                    Dim fg As Integer = (t + (g * _sourceBitmap.Width * 3))
                                    _primaryData(fg + 0) = values(i + 0) 'aquí se pone las componentes te rojo y verde y azul para el punto en mi background
                                    _primaryData(fg + 1) = values(i + 1)
                                    _primaryData(fg + 2) = values(i + 2)
                                    'se ha llenado un punto de las areas  .
                                End If


                                w_x0 = w_x0 + 3

                            Next

                            w_y0 = w_y0 + 1
                            w_x0 = (bm.Width Mod 4) * w_y0

                        Next 'g
                        _flagTable(_frameIndex3) += 1


                    End If
                End If
            End If


            ' The counter restart runs for every channel, not only kind 1, so counters of other
            ' kinds can be reset here too.
            If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then 'si se ha excedido de lo que puede mostrar el canal
                If _activeFlags(panel, _currentPage2, _frameIndex3) = True Then '' aplica para los canales que pueden perder el control y ser deshabilitados
                    'lo que hace es saber si el canal pierde el control y es deshabilitado
                    If _boolGrid01(panel, _currentPage2, _frameIndex3) = True Then 'el canal repite la animación
                        If (_currentMark - _currentStep) > _countsPerSlot(_frameIndex3) Then _flagTable(_frameIndex3) = 1  'si la duración de la animación es mayor que el limite se borra la animación
                    Else 'la animación no está en modo de repetición
                        If _flagTable(_frameIndex3) > _countsPerSlot(_frameIndex3) Then
                            If _boolGrid01(panel, _currentPage2, _frameIndex3) = False Then _flagTable(_frameIndex3) = 1
                            'la animación ha llegado al límite de la repetición
                        End If
                    End If
                End If
            End If

        Next

        For _frameIndex3 = 1 To 10  'se recorren estos canales: mouth, highlight

            ' Kind 2 channels are drawn on every call, with no frame counter check and no counter
            ' change.
            If _cellKinds(panel, _currentPage2, _frameIndex3) = 2 Then

                ' The pixels read below come from _previewTile after RenderFrame2 returns.
                RenderFrame2() 'se racupera la imagen del panel
                'se creará ahora un background
                Dim _x1 As Integer = 0
                Dim _y1 As Integer = 0
                Dim items As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
                Dim rec As System.Drawing.Rectangle = New Rectangle(0, 0, _previewTile.Width, _previewTile.Height)
                Dim tileData As System.Drawing.Imaging.BitmapData = _previewTile.LockBits(rec, Imaging.ImageLockMode.ReadWrite, items)
                Dim ptr As IntPtr = tileData.Scan0
                ' Same stride rule: width 7 gives 21 + 3 = 24 bytes per row.
                Dim bytes As Integer = (_previewTile.Width * _previewTile.Height * 3) + (_previewTile.Width Mod 4) * _previewTile.Height ' se leen los bytes

                Dim values(bytes - 1) As Byte
                System.Runtime.InteropServices.Marshal.Copy(ptr, values, 0, bytes) 'se copian en values 
                System.Runtime.InteropServices.Marshal.Copy(values, 0, ptr, bytes)
                _previewTile.UnlockBits(tileData)
                Dim w_y0 As Integer = 0
                Dim w_x0 As Integer = 0


                Dim y1 As Integer = _rightEdge(panel, _currentPage2, _frameIndex3) * 3 - 1
                Dim y2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                If _leftEdge(panel, _currentPage2, _frameIndex3) < 0 Then _leftEdge(panel, _currentPage2, _frameIndex3) = 0

                For g As Integer = _originY(panel, _currentPage2, _frameIndex3) To y2  'desde aquí serán la ordenada de mi tobog


                    For t As Integer = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To y1 Step 3


                        Dim i As Integer = ((w_x0 + (w_y0 * _previewTile.Width * 3))) 'aquí se debe buscar el punto i, que es equivalente a x,y

                        If values(i + 0) > 0 Or values(i + 1) > 0 Or values(i + 2) > 0 Then
                            'hay componentes significativas en ese punto
                            Dim fg As Integer = (t + (g * _sourceBitmap.Width * 3))
                            _primaryData(fg + 0) = values(i + 0) 'aquí se pone las componentes te rojo y verde y azul para el punto en mi background
                            _primaryData(fg + 1) = values(i + 1)
                            _primaryData(fg + 2) = values(i + 2)

                            'se ha llenado un punto de las areas  .
                        End If


                        w_x0 = w_x0 + 3

                    Next


                    w_y0 = w_y0 + 1
                    ' Skips the padding of every finished row, as in the animated loop.
                    w_x0 = (_previewTile.Width Mod 4) * w_y0


                Next 'g

            End If
        Next

        ' _isComplete is set even when no channel drew anything.
        _isComplete = True

    End Sub


End Class
