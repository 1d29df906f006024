Public Class InfoTests
    <Fact>
    Public Sub InfoMenuOpensTheInformationBoxAndClosesIt()
        Using window As New MainForm3()
            window.Show()
            Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK)
            Click(window, "InfoButton_Click")
            Assert.Equal({"InfoForm"}, answered)
        End Using
    End Sub

    <Fact>
    Public Sub AboutMenuShowsItsWindowBesideTheMainWindow()
        Using window As New MainForm3()
            window.Show()
            Click(window, "ShowAboutWindow")
            Dim shown As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) TypeOf f Is refr)
            Assert.False(shown.Modal)
            shown.Close()
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is refr)
        End Using
    End Sub

    <Fact>
    Public Sub StartUpShowsThePageEditorAndTheBoard()
        Using window As New MainForm3()
            window.Show()
            Settle()
            Assert.True(CType(Field(window, "EffectGroupBox"), Control).Visible)
            Assert.False(CType(Field(window, "PreviewGroupBox"), Control).Visible)
            Assert.True(CType(Field(window, "PointerPictureBox"), Control).Visible)
            Assert.False(CType(Field(window, "PollTimer"), Timer).Enabled)
            Assert.False(CType(Field(window, "StatusTimer"), Timer).Enabled)
        End Using
    End Sub
End Class
