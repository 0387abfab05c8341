Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

''' <summary>The converting jobs: To WAV, To FLAC, To MP3, Split cue, play a selection as WAV.</summary>
Public Class ConvertTests

    ''' <summary>
    ''' Program folder; converted files are expected under its tempwav subfolder and split tracks
    ''' under tempcue.
    ''' </summary>
    Private Shared ReadOnly Prog As String = Application.StartupPath

    ''' <summary>The window with a list of tones made here (cue sheets as they are), all selected.</summary>
    Friend Shared Function Player(ParamArray files() As String) As PurePlayer.Form1
        Dim f = Ui.Shown(New PurePlayer.Form1())
        For Each x In files
            ' A cue sheet is listed by the full path of the file as written; any other name goes
            ' to Ui.Tone with 0.3, and whatever that returns is listed.
            f.playlist.Items.Add(If(x.EndsWith(".cue"), Path.GetFullPath(x), Ui.Tone(x, 0.3)))
        Next
        ' Every entry starts selected; a test that needs a smaller selection clears it itself.
        f.selectall.PerformClick()
        Return f
    End Function

    ''' <summary>Waits for the explorer stand-in's window on the folder, closes it; False if none came.</summary>
    Friend Shared Function Explorer(folder As String) As Boolean
        ' Polls up to 25 times at 200 ms, about 5 s, for windows whose name matches the folder
        ' with backslashes turned into slashes.
        For i = 1 To 25
            Dim w = Ui.Run("xdotool", "search --name """ & folder.Replace("\", "/") & """").Trim()
            If w <> "" Then
                ' The search prints one id per line, and every window found is killed so that none
                ' is left for the next test.
                For Each id In w.Split(ControlChars.Lf)
                    Ui.Run("xdotool", "windowkill " & id)
                Next
                Return True
            End If
            Threading.Thread.Sleep(200)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Entries are returned exactly as listed, backslashes kept, so expected paths here mix "\" and
    ''' "/" as the program builds them.
    ''' </summary>
    Friend Shared Function Entries(f As PurePlayer.Form1) As String()
        Return f.playlist.Items.Cast(Of String)().ToArray()
    End Function

    <Theory, InlineData("wav"), InlineData("flac"), InlineData("mp3")>
    Public Sub ConverterReplacesEachEntryByItsFile(kind As String)
        Ui.WorkDir()
        Using f = Player("a.flac", "bé.mp3", "c.ogg", "d.wav", "e.ape")
            ' Picks the button for the kind: wav gives towav, flac gives toflac, and anything else
            ' gives tomp3.
            Dim b = If(kind = "wav", f.towav, If(kind = "flac", f.toflac, f.tomp3))
            b.PerformClick()
            Dim t = Prog & "\tempwav\"
            ' Each entry must be replaced in place by tempwav\name.kind. The accented bé.mp3 is
            ' expected as bd1, so for flac it becomes tempwav\bd1.flac, while the others keep
            ' their base names.
            Assert.Equal({t & "a." & kind, t & "bd1." & kind, t & "c." & kind, t & "d." & kind, t & "e." & kind}, Entries(f))
            For Each x In Entries(f)
                ' soxi -t prints the detected file type, so each output must really be of the
                ' chosen kind, not just named so.
                Assert.Equal(kind, Ui.Run("soxi", "-t """ & x.Replace("\", "/") & """").Trim())
            Next
            ' A window on tempwav is also expected to open after converting.
            Assert.True(Explorer(Prog & "\tempwav"))
        End Using
    End Sub

    <Fact>
    Public Sub ConvertersRefuseNoSelectionAndCueSheets()
        Ui.WorkDir()
        ' A one-line cue sheet is enough, since each button is expected to refuse it before
        ' converting anything.
        File.WriteAllText("s.cue", "FILE ""a.wav"" WAVE")
        Using f = Player("a.wav", "s.cue")
            Dim before = Entries(f)
            For Each b In {f.towav, f.toflac, f.tomp3}
                f.playlist.ClearSelected()
                ' With nothing selected, each button must give only the select message. With all
                ' selected, the cue entry must give the refusal, and the list must stay as it was.
                Assert.Equal({"Please select at least 1 track"}, Ui.Answer(AddressOf b.PerformClick))
                f.selectall.PerformClick()
                Assert.Equal({"Cue files not allowed"}, Ui.Answer(AddressOf b.PerformClick))
                Assert.Equal(before, Entries(f))
            Next
            ' The result is ignored here; any tempwav window that did open is closed so it does
            ' not reach the next test.
            Explorer(Prog & "\tempwav")
        End Using
    End Sub

    <Fact>
    Public Sub SplitCueListsOneWavATrackNamedByItsStrippedTitle()
        Ui.WorkDir()
        Ui.Tone("album.wav", 1)
        ' Titles carry : ? < > | { } \ / that the expected names lack. INDEX 00:00:40 is 40 frames
        ' of 1/75 s, about 0.53 s into the one-second tone.
        File.WriteAllLines("album.cue", {"TITLE ""Best: of""", "FILE ""album.wav"" WAVE", "  TRACK 01 AUDIO",
            "    TITLE ""One? <a|b>""", "    INDEX 01 00:00:00", "  TRACK 02 AUDIO", "    TITLE ""Two {x}\y/z""", "    INDEX 01 00:00:40"})
        Using f = Player("a.wav", "album.cue", "z.wav")
            f.playlist.ClearSelected()
            f.playlist.SetSelected(0, True)
            ' With only a.wav selected, the split must report Not a cue file. With two entries
            ' selected, it must ask for one file.
            f.splitcue.PerformClick()
            Assert.Equal("Not a cue file", f.output.Text)
            f.playlist.SetSelected(0, True)
            f.playlist.SetSelected(1, True)
            f.splitcue.PerformClick()
            Assert.Equal("Please select one file", f.output.Text)
            Explorer(Prog & "\tempcue")
            f.playlist.ClearSelected()
            f.playlist.SetSelected(1, True)
            f.splitcue.PerformClick()
            Dim t = Prog & "/tempcue/"
            ' The cue entry must be replaced in place by its two numbered, stripped tracks between
            ' the untouched a.wav and z.wav. For example, "Two {x}\y/z" becomes "02 Two xyz.wav".
            Assert.Equal({Path.GetFullPath("a.wav"), t & "01 One ab.wav", t & "02 Two xyz.wav", Path.GetFullPath("z.wav")}, Entries(f))
            ' tempcue must hold exactly these two files, with the same paths as the entries, in
            ' sorted order.
            Assert.Equal(Entries(f).Skip(1).Take(2), Directory.GetFiles(t).OrderBy(Function(x) x))
            Assert.True(Explorer(Prog & "\tempcue"))
        End Using
    End Sub

    <Fact>
    Public Sub Button1ConvertsTheSelectionToWavAndPlaysItFromTheFirst()
        Ui.WorkDir()
        ' An empty cue sheet suffices, because it is listed only to be refused.
        File.WriteAllText("s.cue", "")
        Using f = Player("s.cue", "a.flac", "b.ogg", "c.mp3")
            f.playlist.ClearSelected()
            f.playlist.SetSelected(2, True)
            ' One selected entry is too few for Button1. Adding the cue entry brings the cue
            ' refusal, after which the selection is expected to be cleared.
            Assert.Equal({"Please select at least 2 tracks"}, Ui.Answer(AddressOf f.Button1.PerformClick))
            f.playlist.SetSelected(0, True)
            Assert.Equal({"Cue files not allowed"}, Ui.Answer(AddressOf f.Button1.PerformClick))
            Assert.Equal(0, f.playlist.SelectedItems.Count)
            f.playlist.SetSelected(2, True)
            f.playlist.SetSelected(3, True)
            ' b.ogg and c.mp3 must be converted and played from tempwav in list order, and entries
            ' 2 and 3 replaced by those wav paths.
            Dim played = Playing.Players(Playing.Started(f, AddressOf f.Button1.PerformClick))
            Assert.Equal({Prog & "/tempwav/b.wav", Prog & "/tempwav/c.wav"}, played)
            Assert.Equal({Prog & "\tempwav\b.wav", Prog & "\tempwav\c.wav"}, Entries(f).Skip(2))
        End Using
    End Sub

End Class
