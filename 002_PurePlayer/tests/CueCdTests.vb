Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Tests of cue splitting, disc ripping and the drive letter checks. Paths are compared with "/"
''' only, through Held and Entries.
''' </summary>
Public Class CueCdTests

    ''' <summary>The files of a program folder's subfolder, sorted, with "/" only.</summary>
    Private Shared Function Held(folder As String) As String()
        ' The ordinal sort keeps the order independent of culture, so it can be compared element
        ' by element with the playlist.
        Return Directory.GetFiles(Application.StartupPath & "/" & folder).Select(Function(x) x.Replace("\", "/")).OrderBy(Function(x) x, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Function Entries(f As PurePlayer.Form1) As String()
        ' Backslashes become slashes so that entries built with either separator compare equal to
        ' Held's paths.
        Return f.playlist.Items.Cast(Of String)().Select(Function(x) x.Replace("\", "/")).ToArray()
    End Function

    <Fact>
    Public Sub CueEntryIsSplitIntoItsTracksWhichTakeItsPlaceAndPlay()
        Ui.WorkDir()
        Ui.Tone("album.flac", 1.5)
        ' Track 02 starts at 00:01:00, one second into the 1.5 s tone. Track 01 is then about
        ' twice as long as track 02, which the final size check relies on.
        File.WriteAllLines("album.cue", {"TITLE ""Live: A/B""", "FILE ""album.flac"" WAVE", "  TRACK 01 AUDIO", "    INDEX 01 00:00:00",
                                         "  TRACK 02 AUDIO", "    INDEX 01 00:01:00"})
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Path.GetFullPath("album.cue"))
            f.playlist.SelectedIndex = 0
            Dim seen = Playing.Started(f, AddressOf f.Button3.PerformClick, 2)
            Dim tracks = Held("tempcue")
            Assert.Equal(2, tracks.Length)
            ' The cue entry must be replaced by exactly the split tracks, and these must also be
            ' the files played, in the same order.
            Assert.Equal(tracks, Entries(f))
            Assert.Equal(tracks, Playing.Players(seen))
            Assert.True(New FileInfo(tracks(0)).Length > New FileInfo(tracks(1)).Length)
        End Using
    End Sub

    <Fact>
    Public Sub CueReachedAfterAnotherEntryIsSplitTooWithItsFileUnquoted()
        Ui.WorkDir()
        ' Only a.wav is selected, so the cue sheet is reached second and must still be split; its
        ' FILE line has no quotes around album.flac.
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Ui.Tone("a.wav"), Playing.Album("FILE album.flac WAVE"))
            f.playlist.SelectedIndex = 0
            Dim seen = Playing.Started(f, AddressOf f.Button3.PerformClick, 3)
            ' Expected players in order: a.wav first, then every tempcue file in ordinal order.
            Assert.Equal({Path.GetFullPath("a.wav")}.Concat(Held("tempcue")), Playing.Players(seen))
        End Using
    End Sub

    <Fact>
    Public Sub MixedModeRipsTheDiscIntoTempAndPlaysItFromThere()
        Ui.WorkDir()
        ' The tones are made as wav on e: and renamed to .cda, so the disc's track files hold wav
        ' data. The 0.5 s and 150 s lengths give clearly different sizes.
        Dim disc = {Ui.Tone("e:/Track01.wav", 0.5), Ui.Tone("e:/Track02.wav", 150)}
        For Each track In disc
            File.Move(track, Path.ChangeExtension(track, ".cda"))
        Next
        Using f = Ui.Shown(New PurePlayer.Form1())
            f.driveletter.Text = "e"
            Dim seen = Playing.Started(f, AddressOf f.Button5.PerformClick, 2)
            Dim ripped = Held("temp")
            Assert.Equal(ripped, Entries(f))
            Assert.Equal(ripped, Playing.Players(seen))
            ' Each ripped file must be exactly as many bytes as its .cda, with tracks paired by
            ' order.
            Assert.Equal(disc.Select(Function(x) New FileInfo(Path.ChangeExtension(x, ".cda")).Length), ripped.Select(Function(x) New FileInfo(x).Length))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub MixedModeAndLoadCdTracksAskForOneDriveLetterWithADisc()
        Ui.WorkDir()
        Using f = Ui.Shown(New PurePlayer.Form1())
            ' driveletter starts empty, so both Button5 and Button2 must ask for a letter. "ee"
            ' must give the single-letter message, and "e" with no disc must give the insert
            ' message from both buttons.
            Dim said = Ui.Answer(AddressOf f.Button5.PerformClick).Concat(Ui.Answer(AddressOf f.Button2.PerformClick)).ToList()
            f.driveletter.Text = "ee"
            said.AddRange(Ui.Answer(AddressOf f.Button5.PerformClick))
            f.driveletter.Text = "e"
            said.AddRange(Ui.Answer(AddressOf f.Button5.PerformClick).Concat(Ui.Answer(AddressOf f.Button2.PerformClick)))
            Assert.Equal({"Please enter the desired CD Drive Letter", "Please enter the desired CD Drive Letter",
                          "Please enter a single CD Drive Letter",
                          "Please insert an Audio CD on drive e", "Please insert an Audio CD on drive e"}, said)
            ' None of these refusals may add anything to the playlist.
            Assert.Empty(f.playlist.Items)
        End Using
    End Sub

    ''' <summary>The arguments of each playcdtrack.bat started: drive, track and the WASAPI box.</summary>
    Private Shared Function CdTracks(seen As List(Of String())) As String()
        ' Items from index 3 on are joined with spaces. For example, drive e, track 1 and an
        ' unchecked box give "e 1 0".
        Return seen.Where(Function(a) a(2).EndsWith("/playcdtrack.bat")).Select(Function(a) String.Join(" ", a.Skip(3))).ToArray()
    End Function

    <Fact>
    Public Sub LoadCdTracksListsTheTracksWhichPlayInTurn()
        Ui.WorkDir()
        Ui.Disc(2)
        Using f = Ui.Shown(New PurePlayer.Form1())
            f.Button2.PerformClick()
            ' Entries take the form e:\TrackNN.cda, with a backslash and a two-digit number.
            Assert.Equal({"e:\Track01.cda", "e:\Track02.cda"}, f.playlist.Items.Cast(Of String)())
            f.playlist.SelectedIndex = 0
            ' Playing from the first entry must start playcdtrack.bat for track 1 and then track 2
            ' on drive e, with the WASAPI box unchecked.
            Assert.Equal({"e 1 0", "e 2 0"}, CdTracks(Playing.Started(f, AddressOf f.Button3.PerformClick, 2)))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CdEntriesRipTheirTracksIntoTempAndPlayInListOrder()
        Ui.WorkDir()
        Ui.Disc(2)
        ' The tracks are listed out of disc order, so the played order shows that list order, not
        ' track number, decides.
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), "e:\Track02.cda", "e:\Track01.cda")
            f.playlist.SelectedIndex = 0
            Dim seen = Playing.Started(f, AddressOf f.Button3.PerformClick, 2)
            Assert.Equal({"e 2 0", "e 1 0"}, CdTracks(seen))
            Assert.Equal({"Track02.wav", "Track01.wav"}, Playing.Players(seen).Select(AddressOf Path.GetFileName))
            ' The first played file, ripped from track 2, must match that track's .cda in byte
            ' length.
            Assert.Equal(New FileInfo("e:/Track02.cda").Length, New FileInfo(Playing.Players(seen)(0)).Length)
            f.Close()
        End Using
    End Sub

    ''' <summary>Repeat All over entries that fail at once ends after a while (or the watchdog unchecks it at 60 s).</summary>
    <Fact>
    Public Sub CdEntriesWithoutADriveLetterStopPlayingUnderRepeatAll()
        Ui.WorkDir()
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), "e:\Track01.cda")
            f.repeatall.Checked = True
            f.playlist.SelectedIndex = 0
            Dim clock = Diagnostics.Stopwatch.StartNew(), ended As New Threading.ManualResetEventSlim()
            ' If Button3 has not returned within 60 s, the side task unchecks repeatall. A loop
            ' that never ends still lets the test finish and then fail on the elapsed time.
            Threading.Tasks.Task.Run(Sub() If Not ended.Wait(60000) Then f.repeatall.Checked = False)
            ' With no drive letter, the cda entry is expected to fail at once, and Button3 must
            ' return on its own under Repeat All.
            f.Button3.PerformClick()
            ended.Set()
            Assert.True(clock.Elapsed.TotalSeconds < 60)
            Assert.Equal("Stopped", f.output.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CdRemovedMessageClearsTheDriveLetter()
        Ui.WorkDir()
        Using f = Ui.Shown(New PurePlayer.Form1())
            f.driveletter.Text = "e"
            Dim xplatui = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
            Dim send = xplatui.GetMethods(BindingFlags.NonPublic Or BindingFlags.Static).First(Function(m) m.Name = "SendMessage" And m.GetParameters().Length = 4)
            ' Sends a message to the form through the Windows Forms assembly's internal
            ' XplatUI.SendMessage, found by reflection as the four-parameter overload. The message
            ' number &H219 is converted to that parameter's enum type, and &H8004 is passed as
            ' wParam.
            send.Invoke(Nothing, {f.Handle, [Enum].ToObject(send.GetParameters()(1).ParameterType, &H219), New IntPtr(&H8004), IntPtr.Zero})
            Assert.Equal("CD Removed", f.cdinfo.Text)
            Assert.Equal("", f.driveletter.Text)
        End Using
    End Sub

End Class
