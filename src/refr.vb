''' <summary>
''' The window MainForm3.ShowAboutWindow shows modeless (DialogHost.occ.refr.Show()). Nothing in the
''' code tells what it holds: the caller uses only Show, pushes and reads no setting and no
''' file, and no other code names it. It is therefore only an empty window.
''' </summary>
Public Class refr
    Inherits System.Windows.Forms.Form
End Class
