Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Tests of playing, both from the command line through the start command and from the window's
''' buttons, keys and play modes.
''' </summary>
Public Class PlayTests

    ''' <summary>Runs the start command, "stubs/start 002 ARGS", from the working folder.</summary>
    Private Shared Function Start(args As String) As Process
        ' UseShellExecute is False, so the file runs directly as a program with "002" put before
        ' the given arguments.
        Return Process.Start(New ProcessStartInfo(Stub("start"), "002 " & args) With {.UseShellExecute = False})
    End Function

    Private Shared Function Stub(name As String) As String
        ' The stubs folder is resolved four levels above the test assembly's base directory.
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/" & name))
    End Function

    ''' <summary>Adds the players and scripts that start to seen until files files were played (or 30 s).</summary>
    Private Shared Sub Watch(seen As List(Of String()), files As Integer)
        Dim clock = Stopwatch.StartNew()
        ' Polls every 100 ms and stops once the distinct played files reach files or 30 s pass. A
        ' timeout does not fail here, so the asserts after it report what was missing.
        While Playing.Players(seen).Distinct().Count() < files And clock.Elapsed.TotalSeconds < 30
            Playing.Look(seen)
            Threading.Thread.Sleep(100)
        End While
    End Sub

    Private Shared Sub EndAll(ParamArray programs() As Process)
        ' Only programs that are not Nothing and still running are killed; AndAlso keeps HasExited
        ' from being read on Nothing.
        For Each program In programs.Where(Function(x) x IsNot Nothing AndAlso Not x.HasExited)
            program.Kill()
        Next
        ' Then each process that Playing.Running returns is sent SIGKILL, with its first field
        ' taken as the process id.
        For Each p In Playing.Running()
            Ui.Run("kill", "-KILL " & p(0))
        Next
    End Sub

    <Fact>
    Public Sub StartPlaysTheGivenAudioFilesInSortedOrder()
        Ui.WorkDir()
        Ui.Tone("b.wav")
        Ui.Tone("a.flac")
        File.WriteAllText("x.txt", "not audio")
        Dim churn = Playing.Churn()
        ' x.txt is passed too, but only the two audio files may play, and a.flac comes before
        ' b.wav although it is given last.
        Dim program = Start("b.wav x.txt a.flac")
        Dim seen As New List(Of String())
        Try
            Watch(seen, 2)
            ' The program must still be running after both files have played.
            Assert.False(program.HasExited)
        Finally
            ' churn and the program are ended in Finally, so nothing is left running if Watch or
            ' the assert fails.
            EndAll(churn, program)
        End Try
        Assert.Equal({"a.flac", "b.wav"}, Playing.Players(seen).Distinct())
        ' pureplayer.bat must be started once per file, with the name as given as its first
        ' argument, in the same sorted order.
        Assert.Equal({"a.flac", "b.wav"}, seen.Where(Function(a) a(2).EndsWith("/pureplayer.bat")).Select(Function(a) a(3)))
    End Sub

    <Fact>
    Public Sub SecondStartWithAFileEndsTheCopyAlreadyPlaying()
        Ui.WorkDir()
        Ui.Tone("long.wav", 30)
        Ui.Tone("b.wav")
        ' second stays Nothing until it is started; EndAll skips Nothing, so the Finally works
        ' even if the first watch fails.
        Dim first = Start("long.wav"), second As Process = Nothing
        Dim seen As New List(Of String())
        Try
            Watch(seen, 1)
            second = Start("b.wav")
            Watch(seen, 2)
            ' The first copy must exit within 5 s and its long.wav player must be gone, while the
            ' second copy keeps running.
            Assert.True(first.WaitForExit(5000))
            Assert.DoesNotContain("long.wav", Playing.Players(Playing.Running()))
            Assert.False(second.HasExited)
        Finally
            EndAll(first, second)
        End Try
        Assert.Equal({"long.wav", "b.wav"}, Playing.Players(seen).Distinct())
    End Sub

    ''' <summary>
    ''' The program run from a copy of its folder named "PurePlayer": a cue sheet is still split
    ''' and the end of playing still removes the copy that an accented name plays through.
    ''' </summary>
    <Fact>
    Public Sub StartInAFolderNamedInCapitalsSplitsTheCueAndRemovesTheCopy()
        ' The copy's folder is named PurePlayer in capitals, and it is run there with mono, so
        ' Application.StartupPath is the copy.
        Dim copy = Directory.CreateDirectory(Path.Combine(Ui.WorkDir(), "PurePlayer")).FullName
        For Each x In Directory.GetFiles(Application.StartupPath)
            File.Copy(x, Path.Combine(copy, Path.GetFileName(x)))
        Next
        Ui.Run(Stub("install"), copy)
        Playing.Album("FILE ""album.flac"" WAVE")
        Ui.Tone("Café.wav")
        ' album.cue and Café.wav are given relative to the working folder.
        Dim program = Process.Start("mono", """" & copy & "/PurePlayer.exe"" album.cue Café.wav")
        Dim seen As New List(Of String())
        Try
            Watch(seen, 3)
            ' Waits up to 50 times 200 ms, that is 10 s, for bd.wav to go after three files have
            ' played.
            For i = 1 To 50
                If Not File.Exists(copy & "/bd.wav") Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Assert.False(File.Exists(copy & "/bd.wav"))
        Finally
            EndAll(program)
        End Try
        Dim tracks = Directory.GetFiles(copy & "/tempcue").OrderBy(Function(x) x, StringComparer.Ordinal)
        ' Expected order: the tracks split from album.cue in ordinal order, then bd.wav, through
        ' which Café.wav plays.
        Assert.Equal(tracks.Concat({copy & "/bd.wav"}), Playing.Players(seen).Distinct())
    End Sub

    <Fact>
    Public Sub PlayPlaysTheSelectedEntryThenTheOnesAfterItPassingOverAMissingOne()
        Ui.WorkDir()
        ' gone.wav is listed by full path but never made, and d.ape is expected to reach the
        ' player as d.wav.
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Ui.Tone("a.wav"), Ui.Tone("b.mp3"), Path.GetFullPath("gone.wav"), Ui.Tone("c.ogg"), Ui.Tone("d.ape"))
            f.playlist.SelectedIndex = 1
            Dim seen = Playing.Started(f, AddressOf f.Button3.PerformClick)
            ' Starting at index 1 means a.wav never plays and gone.wav is passed over. The run
            ' must end with Stopped and the title PurePlayer, the state Stopplay leaves.
            Assert.Equal({"b.mp3", "c.ogg", "d.wav"}, Playing.Players(seen).Select(AddressOf Path.GetFileName))
            Assert.Equal("Stopped", f.output.Text)
            Assert.Equal("PurePlayer", f.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PlayingGoesOnWhileOtherProcessesComeAndGo()
        Ui.WorkDir()
        Dim churn = Playing.Churn()
        Try
            Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Ui.Tone("a.wav"), Ui.Tone("b.wav"))
                f.playlist.SelectedIndex = 0
                Dim seen = Playing.Started(f, AddressOf f.Button3.PerformClick)
                ' Both entries must play in order while churn runs. The Finally kills churn even
                ' when the form or an assert fails.
                Assert.Equal({"a.wav", "b.wav"}, Playing.Players(seen).Select(AddressOf Path.GetFileName))
            End Using
        Finally
            churn.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickAndEnterPlayTheSelection()
        Ui.WorkDir()
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Ui.Tone("a.wav"), Ui.Tone("b.wav"))
            f.playlist.SelectedIndex = 1
            ' OnDoubleClick is raised on the list with index 1 selected, and Enter is then sent
            ' with index 0 selected, so each action must play just its own entry.
            Dim clicked = Playing.Started(f, Sub() Playing.Raise(f.playlist, "OnDoubleClick", EventArgs.Empty))
            f.playlist.ClearSelected()
            f.playlist.SelectedIndex = 0
            Dim entered = Playing.Started(f, Sub() Playing.Key(f, Keys.Enter), 1)
            Assert.Equal({"b.wav"}, Playing.Players(clicked).Select(AddressOf Path.GetFileName))
            Assert.Equal({"a.wav"}, Playing.Players(entered).Select(AddressOf Path.GetFileName))
        End Using
    End Sub

    <Fact>
    Public Sub PlayWithoutOneSelectedEntryAsksForOne()
        Ui.WorkDir()
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Ui.Tone("a.wav"))
            ' With no entry selected, Button3 must only answer with a message and leave nothing
            ' running.
            Dim said = Ui.Answer(AddressOf f.Button3.PerformClick)
            Assert.Equal({"Please select one file to play"}, said)
            Assert.Empty(Playing.Running())
        End Using
    End Sub

    <Fact>
    Public Sub BadTypeIsSkippedAndAnAccentedNamePlaysThroughItsBdCopy()
        Ui.WorkDir()
        File.WriteAllText("x.txt", "not audio")
        ' x.txt comes first and is selected, so skipping it is seen. Café.wav must play as bd.wav
        ' in the program folder, and that copy must be gone once playing ends.
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Path.GetFullPath("x.txt"), Ui.Tone("Café.wav"))
            f.playlist.SelectedIndex = 0
            Dim seen = Playing.Started(f, AddressOf f.Button3.PerformClick)
            Dim copy = Application.StartupPath & "/bd.wav"
            Assert.Equal({copy}, Playing.Players(seen))
            Assert.False(File.Exists(copy))
        End Using
    End Sub

    <Fact>
    Public Sub WasapiBoxPassesOneAndShowCmdStillPlays()
        Ui.WorkDir()
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Ui.Tone("a.flac"))
            f.usewasapi.Checked = True
            f.showcmd.Checked = True
            f.playlist.SelectedIndex = 0
            Dim seen = Playing.Started(f, AddressOf f.Button3.PerformClick)
            ' Single requires exactly one pureplayer.bat start. Its arguments must be the full
            ' path and "1" for the checked WASAPI box, while showcmd must not stop playing.
            Dim script = seen.Single(Function(a) a(2).EndsWith("/pureplayer.bat"))
            Assert.Equal({Path.GetFullPath("a.flac"), "1"}, script.Skip(3))
            Assert.Equal({Path.GetFullPath("a.flac")}, Playing.Players(seen))
        End Using
    End Sub

    <Fact>
    Public Sub StopKeyEndsThePlayerAndThePlaying()
        Ui.WorkDir()
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Ui.Tone("a.wav", 5), Ui.Tone("b.wav"))
            f.playlist.SelectedIndex = 0
            Dim clock = Stopwatch.StartNew()
            ' a.wav lasts 5 s, so returning within 4 s shows that the S key ended it early. b.wav
            ' must never play and nothing may be left running.
            Dim seen = Playing.Started(f, AddressOf f.Button3.PerformClick, 1, Sub() Playing.Key(f, Keys.S))
            Assert.True(clock.Elapsed.TotalSeconds < 4)
            Assert.Equal({"a.wav"}, Playing.Players(seen).Select(AddressOf Path.GetFileName))
            Assert.Empty(Playing.Running())
            Assert.Equal("Stopped", f.output.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NextAndPreviousMoveThenPlay()
        Ui.WorkDir()
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Ui.Tone("a.wav", 5), Ui.Tone("b.wav", 5), Ui.Tone("c.wav", 5))
            f.playlist.SelectedIndex = 0
            ' From a.wav, N moves to b.wav, PageUp back to a.wav, Button18 to b.wav and Button19
            ' to a.wav. Each step is expected to start one player.
            Dim n = Playing.Started(f, Sub() Playing.Key(f, Keys.N), 1)
            Dim pageup = Playing.Started(f, Sub() Playing.Key(f, Keys.PageUp), 1)
            Dim nextButton = Playing.Started(f, AddressOf f.Button18.PerformClick, 1)
            Dim previousButton = Playing.Started(f, AddressOf f.Button19.PerformClick, 1)
            Assert.Equal({"b.wav", "a.wav", "b.wav", "a.wav"},
                         {n, pageup, nextButton, previousButton}.SelectMany(AddressOf Playing.Players).Select(AddressOf Path.GetFileName))
        End Using
    End Sub

    <Fact>
    Public Sub RepeatOneReplaysRepeatAllWrapsShufflePlaysOnAtRandom()
        Ui.WorkDir()
        Using f = Playing.Listed(Ui.Shown(New PurePlayer.Form1()), Ui.Tone("a.wav"), Ui.Tone("b.wav"))
            f.repeatone.Checked = True
            f.playlist.SelectedIndex = 0
            ' Repeat One from a.wav must play a.wav twice.
            Dim one = Playing.Players(Playing.Started(f, AddressOf f.Button3.PerformClick, 2))
            f.repeatone.Checked = False
            f.repeatall.Checked = True
            f.playlist.ClearSelected()
            f.playlist.SelectedIndex = 1
            ' Repeat All from b.wav, the last entry, must wrap to a.wav.
            Dim all = Playing.Players(Playing.Started(f, AddressOf f.Button3.PerformClick, 2))
            f.repeatall.Checked = False
            f.shuffle.Checked = True
            f.playlist.ClearSelected()
            f.playlist.SelectedIndex = 1
            Dim shuffled = Playing.Players(Playing.Started(f, AddressOf f.Button3.PerformClick, 2))
            Assert.Equal({"a.wav", "a.wav"}, one.Select(AddressOf Path.GetFileName))
            Assert.Equal({"b.wav", "a.wav"}, all.Select(AddressOf Path.GetFileName))
            Assert.Equal(2, shuffled.Count)
            ' Subset takes the superset first: every played path must be a playlist entry. The
            ' HashSet drops repeats, so playing one entry twice still passes.
            Assert.Subset(New HashSet(Of String)(f.playlist.Items.Cast(Of String)()), New HashSet(Of String)(shuffled))
        End Using
    End Sub

End Class
