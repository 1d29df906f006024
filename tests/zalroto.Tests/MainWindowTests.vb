Public Class MainWindowTests
    <Fact>
    Public Sub MainWindowOpensWithItsEditors()
        Using window As New MainForm3()
            window.Show()
            Application.DoEvents()
            Assert.NotNull(Field(window, "TopMenuStrip"))
            Assert.NotNull(Field(window, "MainToolStrip"))
            Assert.NotNull(Field(window, "ContentTree"))
            Assert.True(CType(Field(window, "EffectGroupBox"), Control).Visible)
            For Each editor As String In {"ListPageGroupBox", "PreviewGroupBox", "TransferGroupBox"}
                Assert.NotNull(Field(window, editor))
            Next
        End Using
    End Sub
End Class
