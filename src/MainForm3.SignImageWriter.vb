' Reorders a 24-bit pixel buffer into bytes whose eight bits come from eight 16-row bands of the
' image, and writes those bytes to an output stream. Samples are read from _primaryData, and also
' from _secondaryData when _useAlternateSource is set. They are passed through _lookupTable and
' then packed either into eleven bit planes or into one thresholded plane, depending on
' BackupCheck. Class fields serve as loop counters and carry state between calls, such as
' _markerPosition, which moves on each call, and _finished, which is set at the end. _primaryData,
' _lookupTable, _bitPlanes, _outputBuffer and _outputStream must all be in place before the call.
Partial Public NotInheritable Class MainForm3
       Inherits Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' The result is always Nothing. The useful output is the bytes written to _outputStream, the
    ''' contents of _bitPlanes, the window caption and _finished. Only the bitmap's size is read.
    ''' Pixel values come from the data arrays, indexed as packed rows of width*3 bytes, with blue,
    ''' green and red at byte offsets 0, 1 and 2.
    ''' </summary>
    Public Function BuildPrinterImage() As Object


        ' Only Size is read from _outputBitmap after this point, so its width limits which columns
        ' are sampled and its height decides which bands are read.
        _outputBitmap = _sourceBitmap

        ' mask holds the single bit being copied and plane holds its position, 0 to 10.
        Dim mask As Int32, plane As Int32
        ' Eight sample arrays, one per 16-row band, with indices 0 to 16384. They start at zero on
        ' every call, so skipped columns and unread bands remain zero. Bit j of each packed byte
        ' comes from the j-th array, in the order family, family2, family3, family4, mum, misha,
        ' mum2, misha2.
        Dim family(16384) As Int16, family2(16384) As Int16, family3(16384) As Int16, family4(16384) As Int16
        Dim mum(16384) As Int16, misha(16384) As Int16, mum2(16384) As Int16, misha2(16384) As Int16

        ' These loop counters are class fields rather than locals, so they are reset here and
        ' still hold their last loop values when the method returns.
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0

        Dim gal As Int32
        Dim c As Int32
        ' Row stride in bytes, at three bytes per pixel; a width of 320 gives c = 960. No padding
        ' between rows is allowed for.
        c = _outputBitmap.Size.Width * 3

        ' Each name ending in a digit k holds the byte offset of a row in band k. The A set and
        ' the B set together cover the two rows taken from each band for the current r.
        Dim redB0, redB1, redB2, redB3, redB4, redB5, redB6, redB7 As Int32
        Dim blueB0, blueB1, blueB2, blueB3, blueB4, blueB5, blueB6, blueB7 As Int32
        Dim greenB0, greenB1, greenB2, greenB3, greenB4, greenB5, greenB6, greenB7 As Int32
        Dim redA0, redA1, redA2, redA3, redA4, redA5, redA6, redA7 As Int32
        Dim blueA0, blueA1, blueA2, blueA3, blueA4, blueA5, blueA6, blueA7 As Int32
        Dim greenA0, greenA1, greenA2, greenA3, greenA4, greenA5, greenA6, greenA7 As Int32

        ' There are four passes, with _blockRow running 3, 2, 1, 0. Each pass yields 40 blocks × 2
        ' × 8 columns × 6 samples = 3840 samples, so _sampleIndex ends at 15360 whatever the
        ' width. The write loop at the end takes the samples in 3840-sample chunks in this same
        ' pass order.
        For _blockRow = 3 To 0 Step -1

            ' This always runs 40 blocks of 8 columns, covering columns 0 to 319. Columns at or
            ' beyond the bitmap width are skipped by the checks below.
            For _blockColumn = 0 To 319 Step 8

                ' With _blockRow2 at 0 and 4, the combined row r = _blockRow + _blockRow2 covers 0
                ' to 7 over the whole method, in the order 3, 7, 2, 6, 1, 5, 0, 4.
                For _blockRow2 = 0 To 7 Step 4

                    ' The A offsets address row r of band 0, and for a band k of 1 or more, row
                    ' 16k+15−r, counting back from that band's last row. For example, r = 7 with c
                    ' = 960 gives redA0 = 7·960+2 = 6722 and redA1 = 24·960+2 = 23042.
                    redA0 = (0 + (_blockRow + _blockRow2)) * c + 2
                    redA1 = (31 - (_blockRow + _blockRow2)) * c + 2
                    redA2 = (47 - (_blockRow + _blockRow2)) * c + 2
                    redA3 = (63 - (_blockRow + _blockRow2)) * c + 2
                    redA4 = (79 - (_blockRow + _blockRow2)) * c + 2
                    redA5 = (95 - (_blockRow + _blockRow2)) * c + 2
                    redA6 = (111 - (_blockRow + _blockRow2)) * c + 2
                    redA7 = (127 - (_blockRow + _blockRow2)) * c + 2

                    ' Green uses byte offset 1, red uses 2 and blue uses 0 within each three-byte
                    ' pixel.
                    greenA0 = (0 + (_blockRow + _blockRow2)) * c + 1
                    greenA1 = (31 - (_blockRow + _blockRow2)) * c + 1
                    greenA2 = (47 - (_blockRow + _blockRow2)) * c + 1
                    greenA3 = (63 - (_blockRow + _blockRow2)) * c + 1
                    greenA4 = (79 - (_blockRow + _blockRow2)) * c + 1
                    greenA5 = (95 - (_blockRow + _blockRow2)) * c + 1
                    greenA6 = (111 - (_blockRow + _blockRow2)) * c + 1
                    greenA7 = (127 - (_blockRow + _blockRow2)) * c + 1

                    ' Blue rows match the red and green rows exactly, with no added byte offset.
                    blueA0 = (0 + (_blockRow + _blockRow2)) * c
                    blueA1 = (31 - (_blockRow + _blockRow2)) * c
                    blueA2 = (47 - (_blockRow + _blockRow2)) * c
                    blueA3 = (63 - (_blockRow + _blockRow2)) * c
                    blueA4 = (79 - (_blockRow + _blockRow2)) * c
                    blueA5 = (95 - (_blockRow + _blockRow2)) * c
                    blueA6 = (111 - (_blockRow + _blockRow2)) * c
                    blueA7 = (127 - (_blockRow + _blockRow2)) * c

                    ' The B offsets are the A rows moved by 8: band 0 takes row 8+r, and a band k
                    ' of 1 or more takes row 16k+7−r. Across the eight values of r, the A and B
                    ' rows together cover all 16 rows of each band.
                    redB0 = (8 + (_blockRow + _blockRow2)) * c + 2
                    redB1 = (31 - ((_blockRow + _blockRow2) + 8)) * c + 2
                    redB2 = (47 - ((_blockRow + _blockRow2) + 8)) * c + 2
                    redB3 = (63 - ((_blockRow + _blockRow2) + 8)) * c + 2
                    redB4 = (79 - ((_blockRow + _blockRow2) + 8)) * c + 2
                    redB5 = (95 - ((_blockRow + _blockRow2) + 8)) * c + 2
                    redB6 = (111 - ((_blockRow + _blockRow2) + 8)) * c + 2
                    redB7 = (127 - ((_blockRow + _blockRow2) + 8)) * c + 2

                    greenB0 = (8 + (_blockRow + _blockRow2)) * c + 1
                    greenB1 = (31 - ((_blockRow + _blockRow2) + 8)) * c + 1
                    greenB2 = (47 - ((_blockRow + _blockRow2) + 8)) * c + 1
                    greenB3 = (63 - ((_blockRow + _blockRow2) + 8)) * c + 1
                    greenB4 = (79 - ((_blockRow + _blockRow2) + 8)) * c + 1
                    greenB5 = (95 - ((_blockRow + _blockRow2) + 8)) * c + 1
                    greenB6 = (111 - ((_blockRow + _blockRow2) + 8)) * c + 1
                    greenB7 = (127 - ((_blockRow + _blockRow2) + 8)) * c + 1

                    blueB0 = (8 + (_blockRow + _blockRow2)) * c
                    blueB1 = (31 - ((_blockRow + _blockRow2) + 8)) * c
                    blueB2 = (47 - ((_blockRow + _blockRow2) + 8)) * c
                    blueB3 = (63 - ((_blockRow + _blockRow2) + 8)) * c
                    blueB4 = (79 - ((_blockRow + _blockRow2) + 8)) * c
                    blueB5 = (95 - ((_blockRow + _blockRow2) + 8)) * c
                    blueB6 = (111 - ((_blockRow + _blockRow2) + 8)) * c
                    blueB7 = (127 - ((_blockRow + _blockRow2) + 8)) * c

                    ' Each column stores six samples at consecutive indices, in the order blue B,
                    ' green B, red B, blue A, green A, red A. One column therefore moves
                    ' _sampleIndex on by 6, and an 8-column block by 48.
                    For ColumnOffset = 0 To 7

                        ' Columns past the picture leave their samples at zero.
                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            ' gal is the column's byte offset within a row. For example, block 8
                            ' with offset 5 gives column 13 and gal 39; with c = 960 and r = 7,
                            ' family then reads _primaryData(39 + 15·960) = _primaryData(14439).
                            gal = (_blockColumn + ColumnOffset) * 3
                            family(_sampleIndex) = _primaryData(gal + blueB0)

                            ' Band k is read only when the height exceeds 16k, so shorter images
                            ' leave the higher bands at zero. Band 0 is read in every case, and
                            ' its B rows reach row 15, so the data must hold at least 16 rows.
                            If _outputBitmap.Size.Height > 16 Then
                                family2(_sampleIndex) = _primaryData(gal + blueB1)
                            End If

                            If _outputBitmap.Size.Height > 32 Then
                                family3(_sampleIndex) = _primaryData(gal + blueB2)
                            End If

                            If _outputBitmap.Size.Height > 48 Then
                                family4(_sampleIndex) = _primaryData(gal + blueB3)
                            End If

                            ' By default, bands 4 to 7 of _primaryData fill the last four arrays.
                            ' With _useAlternateSource set, those arrays take bands 0 to 3 of
                            ' _secondaryData instead, using the same offsets and height checks as
                            ' the first four arrays.
                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then
                                    mum(_sampleIndex) = _primaryData(gal + blueB4)
                                End If

                                If _outputBitmap.Size.Height > 80 Then
                                    misha(_sampleIndex) = _primaryData(gal + blueB5)
                                End If

                                If _outputBitmap.Size.Height > 96 Then
                                    mum2(_sampleIndex) = _primaryData(gal + blueB6)
                                End If

                                If _outputBitmap.Size.Height > 112 Then
                                    misha2(_sampleIndex) = _primaryData(gal + blueB7)
                                End If
                            Else
                                ' Band 0 of the second source is read in every case, just like
                                ' band 0 of the first source.
                                mum(_sampleIndex) = _secondaryData(gal + blueB0)

                                If _outputBitmap.Size.Height > 16 Then
                                    misha(_sampleIndex) = _secondaryData(gal + blueB1)
                                End If

                                If _outputBitmap.Size.Height > 32 Then
                                    mum2(_sampleIndex) = _secondaryData(gal + blueB2)
                                End If

                                If _outputBitmap.Size.Height > 48 Then
                                    misha2(_sampleIndex) = _secondaryData(gal + blueB3)
                                End If
                            End If
                        End If
                        ' The index moves on even for skipped columns, so each column keeps a
                        ' fixed position in the sample arrays.
                        _sampleIndex = _sampleIndex + 1

                        ' The remaining five samples follow the same pattern, using the green B,
                        ' red B, blue A, green A and red A offsets in turn.
                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            gal = (_blockColumn + ColumnOffset) * 3
                            family(_sampleIndex) = _primaryData(gal + greenB0)

                            If _outputBitmap.Size.Height > 16 Then
                                family2(_sampleIndex) = _primaryData(gal + greenB1)
                            End If

                            If _outputBitmap.Size.Height > 32 Then
                                family3(_sampleIndex) = _primaryData(gal + greenB2)
                            End If

                            If _outputBitmap.Size.Height > 48 Then
                                family4(_sampleIndex) = _primaryData(gal + greenB3)
                            End If

                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then
                                    mum(_sampleIndex) = _primaryData(gal + greenB4)
                                End If

                                If _outputBitmap.Size.Height > 80 Then
                                    misha(_sampleIndex) = _primaryData(gal + greenB5)
                                End If

                                If _outputBitmap.Size.Height > 96 Then
                                    mum2(_sampleIndex) = _primaryData(gal + greenB6)
                                End If

                                If _outputBitmap.Size.Height > 112 Then
                                    misha2(_sampleIndex) = _primaryData(gal + greenB7)
                                End If
                            Else
                                mum(_sampleIndex) = _secondaryData(gal + greenB0)

                                If _outputBitmap.Size.Height > 16 Then
                                    misha(_sampleIndex) = _secondaryData(gal + greenB1)
                                End If

                                If _outputBitmap.Size.Height > 32 Then
                                    mum2(_sampleIndex) = _secondaryData(gal + greenB2)
                                End If

                                If _outputBitmap.Size.Height > 48 Then
                                    misha2(_sampleIndex) = _secondaryData(gal + greenB3)
                                End If
                            End If
                        End If
                        _sampleIndex = _sampleIndex + 1

                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            gal = (_blockColumn + ColumnOffset) * 3
                            family(_sampleIndex) = _primaryData(gal + redB0)

                            If _outputBitmap.Size.Height > 16 Then
                                family2(_sampleIndex) = _primaryData(gal + redB1)
                            End If

                            If _outputBitmap.Size.Height > 32 Then
                                family3(_sampleIndex) = _primaryData(gal + redB2)
                            End If

                            If _outputBitmap.Size.Height > 48 Then
                                family4(_sampleIndex) = _primaryData(gal + redB3)
                            End If

                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then
                                    mum(_sampleIndex) = _primaryData(gal + redB4)
                                End If

                                If _outputBitmap.Size.Height > 80 Then
                                    misha(_sampleIndex) = _primaryData(gal + redB5)
                                End If

                                If _outputBitmap.Size.Height > 96 Then
                                    mum2(_sampleIndex) = _primaryData(gal + redB6)
                                End If

                                If _outputBitmap.Size.Height > 112 Then
                                    misha2(_sampleIndex) = _primaryData(gal + redB7)
                                End If
                            Else
                                mum(_sampleIndex) = _secondaryData(gal + redB0)

                                If _outputBitmap.Size.Height > 16 Then
                                    misha(_sampleIndex) = _secondaryData(gal + redB1)
                                End If

                                If _outputBitmap.Size.Height > 32 Then
                                    mum2(_sampleIndex) = _secondaryData(gal + redB2)
                                End If

                                If _outputBitmap.Size.Height > 48 Then
                                    misha2(_sampleIndex) = _secondaryData(gal + redB3)
                                End If
                            End If
                        End If
                        _sampleIndex = _sampleIndex + 1

                        ' For each column, the A-row samples are stored after that column's three
                        ' B-row samples.
                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            gal = (_blockColumn + ColumnOffset) * 3
                            family(_sampleIndex) = _primaryData(gal + blueA0)

                            If _outputBitmap.Size.Height > 16 Then
                                family2(_sampleIndex) = _primaryData(gal + blueA1)
                            End If

                            If _outputBitmap.Size.Height > 32 Then
                                family3(_sampleIndex) = _primaryData(gal + blueA2)
                            End If

                            If _outputBitmap.Size.Height > 48 Then
                                family4(_sampleIndex) = _primaryData(gal + blueA3)
                            End If

                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then
                                    mum(_sampleIndex) = _primaryData(gal + blueA4)
                                End If

                                If _outputBitmap.Size.Height > 80 Then
                                    misha(_sampleIndex) = _primaryData(gal + blueA5)
                                End If

                                If _outputBitmap.Size.Height > 96 Then
                                    mum2(_sampleIndex) = _primaryData(gal + blueA6)
                                End If

                                If _outputBitmap.Size.Height > 112 Then
                                    misha2(_sampleIndex) = _primaryData(gal + blueA7)
                                End If
                            Else
                                mum(_sampleIndex) = _secondaryData(gal + blueA0)

                                If _outputBitmap.Size.Height > 16 Then
                                    misha(_sampleIndex) = _secondaryData(gal + blueA1)
                                End If

                                If _outputBitmap.Size.Height > 32 Then
                                    mum2(_sampleIndex) = _secondaryData(gal + blueA2)
                                End If

                                If _outputBitmap.Size.Height > 48 Then
                                    misha2(_sampleIndex) = _secondaryData(gal + blueA3)
                                End If
                            End If
                        End If
                        _sampleIndex = _sampleIndex + 1

                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            gal = (_blockColumn + ColumnOffset) * 3
                            family(_sampleIndex) = _primaryData(gal + greenA0)

                            If _outputBitmap.Size.Height > 16 Then
                                family2(_sampleIndex) = _primaryData(gal + greenA1)
                            End If

                            If _outputBitmap.Size.Height > 32 Then
                                family3(_sampleIndex) = _primaryData(gal + greenA2)
                            End If

                            If _outputBitmap.Size.Height > 48 Then
                                family4(_sampleIndex) = _primaryData(gal + greenA3)
                            End If

                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then
                                    mum(_sampleIndex) = _primaryData(gal + greenA4)
                                End If

                                If _outputBitmap.Size.Height > 80 Then
                                    misha(_sampleIndex) = _primaryData(gal + greenA5)
                                End If

                                If _outputBitmap.Size.Height > 96 Then
                                    mum2(_sampleIndex) = _primaryData(gal + greenA6)
                                End If

                                If _outputBitmap.Size.Height > 112 Then
                                    misha2(_sampleIndex) = _primaryData(gal + greenA7)
                                End If
                            Else
                                mum(_sampleIndex) = _secondaryData(gal + greenA0)

                                If _outputBitmap.Size.Height > 16 Then
                                    misha(_sampleIndex) = _secondaryData(gal + greenA1)
                                End If

                                If _outputBitmap.Size.Height > 32 Then
                                    mum2(_sampleIndex) = _secondaryData(gal + greenA2)
                                End If

                                If _outputBitmap.Size.Height > 48 Then
                                    misha2(_sampleIndex) = _secondaryData(gal + greenA3)
                                End If
                            End If
                        End If
                        _sampleIndex = _sampleIndex + 1

                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            gal = (_blockColumn + ColumnOffset) * 3
                            family(_sampleIndex) = _primaryData(gal + redA0)

                            If _outputBitmap.Size.Height > 16 Then
                                family2(_sampleIndex) = _primaryData(gal + redA1)
                            End If

                            If _outputBitmap.Size.Height > 32 Then
                                family3(_sampleIndex) = _primaryData(gal + redA2)
                            End If

                            If _outputBitmap.Size.Height > 48 Then
                                family4(_sampleIndex) = _primaryData(gal + redA3)
                            End If

                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then
                                    mum(_sampleIndex) = _primaryData(gal + redA4)
                                End If

                                If _outputBitmap.Size.Height > 80 Then
                                    misha(_sampleIndex) = _primaryData(gal + redA5)
                                End If

                                If _outputBitmap.Size.Height > 96 Then
                                    mum2(_sampleIndex) = _primaryData(gal + redA6)
                                End If

                                If _outputBitmap.Size.Height > 112 Then
                                    misha2(_sampleIndex) = _primaryData(gal + redA7)
                                End If
                            Else
                                mum(_sampleIndex) = _secondaryData(gal + redA0)

                                If _outputBitmap.Size.Height > 16 Then
                                    misha(_sampleIndex) = _secondaryData(gal + redA1)
                                End If

                                If _outputBitmap.Size.Height > 32 Then
                                    mum2(_sampleIndex) = _secondaryData(gal + redA2)
                                End If

                                If _outputBitmap.Size.Height > 48 Then
                                    misha2(_sampleIndex) = _secondaryData(gal + redA3)
                                End If
                            End If
                        End If
                        _sampleIndex = _sampleIndex + 1

                    Next
                Next
            Next
        Next

        ' Shows the sample count in the window caption; with the fixed loop bounds, this is 15360.
        Me.Text = CStr(_sampleIndex)

        ' These three samples fall near the end of the final pass. Because they are forced to 255
        ' before the lookup, their output becomes _lookupTable(255) instead of image data.
        family(15350) = 255
        family(15349) = 255
        family(15348) = 255
        ' _markerPosition must lie within 0 to 16384. The 255 written here also passes through the
        ' lookup below.
        family(_markerPosition) = 255

        ' The marker moves 30 samples per call until it reaches 16000 or more, and then stays
        ' where it is.
        If _markerPosition < 16000 Then
            _markerPosition = _markerPosition + 30
        End If

        ' Every element is replaced by _lookupTable of its current value, including the markers
        ' and the tail past 15359, so each stored value must be a valid index into _lookupTable.
        ' _blockRow is reused here as the index.
        For _blockRow = 0 To 16384
            family(_blockRow) = _lookupTable(family(_blockRow))
            family2(_blockRow) = _lookupTable(family2(_blockRow))
            family3(_blockRow) = _lookupTable(family3(_blockRow))
            family4(_blockRow) = _lookupTable(family4(_blockRow))
            mum(_blockRow) = _lookupTable(mum(_blockRow))
            misha(_blockRow) = _lookupTable(misha(_blockRow))
            mum2(_blockRow) = _lookupTable(mum2(_blockRow))
            misha2(_blockRow) = _lookupTable(misha2(_blockRow))
        Next

        ' Clears all twelve plane columns for indices 0 to 16384, so any plane neither branch
        ' fills is written out as zeros.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To 16384
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next

        mask = 0
        plane = 0
        ' The checkbox chooses between two modes. One packs each of the eleven low bits of every
        ' sample into its own plane. The other builds a single thresholded plane and writes it
        ' first in a right-aligned layout.
        If BackupCheck.Checked = True Then

            ' Transposes the eight arrays: for sample i and plane p, bit j of _bitPlanes(i, p) is
            ' bit p of the j-th array. For example, family(i) = 5 and family2(i) = 1 give plane 0
            ' the value 1+2 = 3 and plane 2 the value 1. Indices past 15360 stay zero.
            For _blockRow2 = 0 To 15360
                For plane = 0 To 10

                    mask = 0

                    ' This chain sets mask to 2 raised to plane, from 1 up to 1024, selecting one
                    ' bit per pass.
                    If plane = 0 Then mask = 1
                    If plane = 1 Then mask = 2
                    If plane = 2 Then mask = 4
                    If plane = 3 Then mask = 8
                    If plane = 4 Then mask = 16
                    If plane = 5 Then mask = 32
                    If plane = 6 Then mask = 64
                    If plane = 7 Then mask = 128
                    If plane = 8 Then mask = 256
                    If plane = 9 Then mask = 512
                    If plane = 10 Then mask = 1024

                    ' Each array adds its own distinct power of two, from 1 to 128, so every plane
                    ' value stays within 0 to 255.
                    If (family(_blockRow2) And mask) <> 0 Then _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 1
                    If (family2(_blockRow2) And mask) <> 0 Then _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 2
                    If (family3(_blockRow2) And mask) <> 0 Then _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 4
                    If (family4(_blockRow2) And mask) <> 0 Then _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 8
                    If (mum(_blockRow2) And mask) <> 0 Then _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 16
                    If (misha(_blockRow2) And mask) <> 0 Then _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 32
                    If (mum2(_blockRow2) And mask) <> 0 Then _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 64
                    If (misha2(_blockRow2) And mask) <> 0 Then _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 128

                Next
            Next

        Else

            ' Only plane 0 is filled here. Bit j is set when the j-th array's looked-up value
            ' exceeds 50; for example, family 60, family2 40 and mum 200 give 1+16 = 17.
            For _blockRow2 = 0 To 16383
                If family(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 1
                If family2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 2
                If family3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 4
                If family4(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 8
                If mum(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 16
                If misha(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 32
                If mum2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 64
                If misha2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 128
            Next

            ' Clears the staging buffer, so slots outside the four copied segments are written as
            ' zero.
            Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
            plane = 0
            ' Each of the four segments copies width×4 values, starting from source index 0, 2048,
            ' 4096 and 6144, and shifts them by 2048 − width×4 so that each ends on the last slot
            ' of its 2048-slot window. For example, width 320 copies 1280 values from 0–1279 into
            ' 768–2047. The shift stays non-negative only while width×4 ≤ 2048.
            For _blockColumn = 0 To _outputBitmap.Size.Width * 4 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), plane) = _bitPlanes(_blockColumn, plane)
            Next

            ' Second window: source values from 2048 onward land so they end at 4095.
            For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 + 2048 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), plane) = _bitPlanes(_blockColumn, plane)
            Next

            For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 + 4096 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), plane) = _bitPlanes(_blockColumn, plane)
            Next

            For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 + 6144 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), plane) = _bitPlanes(_blockColumn, plane)
            Next

            plane = 0
            ' Writes 16384 bytes of plane 0 from the staging buffer, ahead of the plane-by-plane
            ' output that both branches share.
            For _blockRow = 0 To 16383
                _outputStream.WriteByte(_outputBuffer(_blockRow, plane))
            Next

        End If

        Dim curs As Int32
        curs = 0

        ' Writes eleven planes, each as four 4096-byte chunks, giving 16384 bytes per plane and
        ' 180224 bytes in total. In the threshold branch, planes 1 to 10 were cleared but never
        ' filled, so they are written as zeros.
        For plane = 0 To 10
            _sampleIndex = 0
            ' Each chunk holds one 3840-sample pass. The index stops moving at the chunk limit, so
            ' the last 256 bytes repeat the sample at that limit; the first chunk writes samples
            ' 0–3839, then sample 3840 another 256 times.
            For _blockRow = 0 To 4095
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, plane))
                If _sampleIndex < 3840 Then _sampleIndex = _sampleIndex + 1
                curs = curs + 1
            Next

            ' The later chunks start where the previous ones stopped, so each pass's first sample
            ' also serves as the padding for the chunk before it.
            _sampleIndex = 3840
            For _blockRow = 0 To 4095
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, plane))
                If _sampleIndex < 7680 Then _sampleIndex = _sampleIndex + 1
                curs = curs + 1
            Next

            _sampleIndex = 7680
            For _blockRow = 0 To 4095
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, plane))
                If _sampleIndex < 11520 Then _sampleIndex = _sampleIndex + 1
                curs = curs + 1
            Next

            ' The final chunk pads with sample 15360, which no sampling step fills.
            _sampleIndex = 11520
            For _blockRow = 0 To 4095
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, plane))
                If _sampleIndex < 15360 Then _sampleIndex = _sampleIndex + 1
                curs = curs + 1
            Next
        Next

        ' Marks completion in the shared _finished field once every byte has been written.
        _finished = True

        ' Nothing is returned; callers depend on the side effects described above.
        Return Nothing
    End Function

End Class
