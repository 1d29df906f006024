Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Writes the frames an item editor made as the next item of the area that Settings1 names
''' (WorkFolder, namfold, panel, ProgramType as the page, naheye as the area), in the layout
''' that MainForm3.ScanSavedFiles and LoadSlotImages read: a header (width, height, frame
''' count), a caption file and one image file per frame.
''' </summary>
Public Module ItemFiles
    Public Function SaveItemFrames(ByVal frames As IList(Of Bitmap), ByVal caption As String) As Integer
        If frames Is Nothing OrElse frames.Count = 0 Then Return 0
        Dim settings = WindowsApplication1.Settings1.Default
        Dim prefix As String = settings.WorkFolder & settings.namfold & SettingKeys.bem("cO^QZS") & settings.panel & SettingKeys.bem("c") & settings.ProgramType & SettingKeys.bem("c") & settings.naheye
        Dim number As Integer = 1
        Do While File.Exists(prefix & SettingKeys.bem("c") & number & SettingKeys.bem(ChrW(17) & "KGK"))
            number += 1
        Loop
        For frame As Integer = 1 To frames.Count
            frames(frame - 1).Save(prefix & SettingKeys.bem("c") & number & SettingKeys.bem("c") & frame & SettingKeys.bem(ChrW(17) & "]RO"), ImageFormat.Png)
        Next
        File.WriteAllLines(prefix & SettingKeys.bem("ck") & number & SettingKeys.bem(ChrW(17) & "KGK"), {caption})
        File.WriteAllLines(prefix & SettingKeys.bem("c") & number & SettingKeys.bem(ChrW(17) & "KGK"), {CStr(settings.AnimationWidth), CStr(settings.AnimationHeight), CStr(frames.Count)})
        Return number
    End Function
End Module
