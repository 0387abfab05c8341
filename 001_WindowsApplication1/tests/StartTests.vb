Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub WindowOpensWithEmptyListDriveEAndRepeatClear()
        Ui.WorkDir()
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            Assert.True(f.Visible)
            Assert.Equal("PurePlayer v1.2", f.Text)
            Assert.Equal(0, f.playlist.Items.Count)
            ' The CD tests that never type a letter depend on this default of "e".
            Assert.Equal("e", f.driveletter.Text)
            Assert.False(f.repeatone.Checked)
            Assert.False(f.repeatall.Checked)
        End Using
    End Sub

End Class
