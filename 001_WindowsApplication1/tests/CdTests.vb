Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>Jobs 3 and 4: the CD buttons on the stand-in disc "e:", and CD entries.</summary>
Public Class CdTests

    ''' <summary>
    ''' Sorts the files in the temp folder under the startup folder by path so that they line up in
    ''' order with the playlist entries compared against them.
    ''' </summary>
    Private Shared Function Ripped() As String()
        Return Directory.GetFiles(Path.Combine(Application.StartupPath, "temp")).OrderBy(Function(x) x).ToArray()
    End Function

    <Fact>
    Public Sub PlayCdSequencialPlaysEveryTrack()
        Ui.WorkDir()
        Ui.Disc(2, 0.3)
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            ' Played watches playcdtrack.bat instead of the default script and collects each run's
            ' arguments in order. stopAt stays 0, so only its 30 s guard would raise Stop.
            Assert.Equal({"e 1", "e 2"}, Played(f, Sub() f.Button1.PerformClick(), "playcdtrack.bat"))
            Assert.True(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PlayCdOneOffRipsAllTracksAndPlaysThemUntilStopped()
        Ui.WorkDir()
        Ui.Disc(2, 0.3)
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            Dim seen = Played(f, Sub() f.Button4.PerformClick(), stopAt:=3)
            Assert.Equal(2, Ripped().Length)
            ' Every ripped file must be in the list, and the list must hold nothing else, in the
            ' same sorted order.
            Assert.Equal(Ripped(), f.playlist.Items.Cast(Of String)())
            Assert.Equal({f.playlist.Items(0), f.playlist.Items(1), f.playlist.Items(0)}, seen)
        End Using
    End Sub

    <Fact>
    Public Sub PlayCdMixedModeQueuesTheTracksRippedWhilePlaying()
        Ui.WorkDir()
        Ui.Disc(3, 0.3)
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            ' Stop is raised once the second play counts, but all three tracks must still be
            ' ripped and listed afterwards.
            Played(f, Sub() f.Button5.PerformClick(), stopAt:=2)
            Assert.Equal(3, Ripped().Length)
            Assert.Equal(Ripped(), f.playlist.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub CdStartsAskForTheDriveLetterAndForADisc()
        Ui.WorkDir()
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            f.playlist.Items.Add("e:\Track01.cda")
            f.playlist.SelectedIndex = 0
            ' Each of the five CD buttons gets both checks. An empty letter must give the
            ' drive-letter prompt, and "e" with no disc set up here must give the insert-disc
            ' prompt. The selected entry keeps Play from stopping first at its own selection
            ' prompt.
            For Each b In {f.Button1, f.Button2, f.Button3, f.Button4, f.Button5}
                f.driveletter.Text = ""
                Assert.Equal({"Please enter the desired CD Drive Letter"}, Ui.Answer(Sub() b.PerformClick()))
                f.driveletter.Text = "e"
                Assert.Equal({"Please insert an Audio CD on drive e"}, Ui.Answer(Sub() b.PerformClick()))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub CdEntriesFromAPlaylistPlayThroughPlaycdtrack()
        Ui.WorkDir()
        ' The tones are renamed to CD track names so that the playlist entries point at files that
        ' exist, the first one 2 s long.
        File.Move(Ui.Tone("e:/1.wav", 2), "e:/Track01.cda")
        File.Move(Ui.Tone("e:/2.wav", 0.3), "e:/Track02.cda")
        ' Six hex digits from a new GUID keep the playlist name apart from those of other runs in
        ' the shared playlist folder.
        Dim pur = Path.Combine(Application.StartupPath, "playlist", "cd" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".pur")
        File.WriteAllLines(pur, {"e:\Track01.cda", "e:\Track02.cda"})
        AwayFromAMinutesEnd()
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            Ui.Answer(Sub() f.Button6.PerformClick(), Ui.Typed(Path.GetFileName(pur)))
            ' The file can go once Button6 has loaded it, because the entries are already in the
            ' list.
            File.Delete(pur)
            f.playlist.SelectedIndex = 0
            Assert.Equal({"e 1", "e 2"}, Played(f, Sub() f.Button3.PerformClick(), "playcdtrack.bat"))
            ' The chk file in the startup folder is expected after a list plays to its end without
            ' Stop.
            Assert.True(File.Exists(Chk))
        End Using
    End Sub

    <Fact>
    Public Sub JustLoadCdTracksListsTheTracksWhichPlayInTurn()
        Ui.WorkDir()
        Ui.Disc(2, 2)
        AwayFromAMinutesEnd()
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            f.Button2.PerformClick()
            Assert.Equal({"Track01.cda", "Track02.cda"}, f.playlist.Items.Cast(Of String)())
            f.playlist.SelectedIndex = 0
            Assert.Equal({"e 1", "e 2"}, Played(f, Sub() f.Button3.PerformClick(), "playcdtrack.bat"))
        End Using
    End Sub

    ''' <summary>play() compares times written as hour, minute and second joined: keep off a minute's end.</summary>
    Private Shared Sub AwayFromAMinutesEnd()
        ' From second 50 on, this sleeps until just past the next minute. For example, at second
        ' 52 it sleeps (61 - 52) * 1000 = 9000 ms and wakes near second 1.
        If Date.Now.Second >= 50 Then Thread.Sleep((61 - Date.Now.Second) * 1000)
    End Sub

End Class
