Imports Xunit

''' <summary>
''' Checks the form's state right after its Load has run, without a disc and with one.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub WindowOpensWithEverythingClear()
        ' A new empty working folder holds no "e:" disc folder, so no drive letter should be
        ' found.
        Ui.WorkDir()
        Using f = Ui.Shown(New PurePlayer.Form1())
            Assert.True(f.Visible)
            Assert.Equal(0, f.playlist.Items.Count)
            For Each box In {f.repeatone, f.repeatall, f.shuffle, f.showcmd, f.usewasapi}
                Assert.False(box.Checked, box.Name)
            Next
            Assert.Equal("", f.driveletter.Text)
            Assert.Equal("", f.output.Text)
            Assert.Equal("", f.cdinfo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WindowOpensWithTheDiscInEDetected()
        Ui.WorkDir()
        ' Disc(1) lays out the "e:" folder with one track, which the form should detect as drive
        ' "e".
        Ui.Disc(1)
        Using f = Ui.Shown(New PurePlayer.Form1())
            Assert.Equal("e", f.driveletter.Text)
            Assert.Equal("CD Ready", f.cdinfo.Text)
        End Using
    End Sub

End Class
