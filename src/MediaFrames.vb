Imports System.Drawing.Imaging

''' <summary>
''' Reads the frames of a picture file (every frame of an animated GIF, one for a still
''' picture) as 24-bit bitmaps. With stretch each frame is drawn at width x height; without it
''' the frame keeps its own size, cut down to at most width x height.
''' </summary>
Public Module MediaFrames
    Public Function ReadFrames(ByVal fileName As String, ByVal width As Integer, ByVal height As Integer, ByVal stretch As Boolean) As List(Of Bitmap)
        Dim frames As New List(Of Bitmap)
        Using source As Image = Image.FromFile(fileName)
            If Not stretch Then
                width = Math.Min(width, source.Width)
                height = Math.Min(height, source.Height)
            End If
            Dim dimension As New FrameDimension(source.FrameDimensionsList(0))
            Dim count As Integer = source.GetFrameCount(dimension)
            For frame As Integer = 0 To count - 1
                source.SelectActiveFrame(dimension, frame)
                Dim bmp As New Bitmap(width, height, PixelFormat.Format24bppRgb)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.DrawImage(source, 0, 0, width, height)
                End Using
                frames.Add(bmp)
            Next
        End Using
        Return frames
    End Function
End Module
