Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

''' <summary>Job 1: filling and arranging the list, and playlists.</summary>
Public Class ListTests

    ''' <summary>
    ''' An array lets Assert.Equal compare the entries one by one, in order, with an expected array.
    ''' </summary>
    Private Shared Function Items(f As WindowsApplication1.Form1) As String()
        Return f.playlist.Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>
    ''' Puts the names straight into the list without any load button, for tests that only rearrange
    ''' it. The caller disposes the form through Using.
    ''' </summary>
    Private Shared Function Listed(ParamArray names() As String) As WindowsApplication1.Form1
        Dim f = Ui.Shown(New WindowsApplication1.Form1())
        f.playlist.Items.AddRange(names)
        Return f
    End Function

    <Fact>
    Public Sub LoadFileAddsTheTypedFile()
        Dim a = Ui.Tone(Path.Combine(Ui.WorkDir(), "a.wav"))
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            ' Button8, answered with the tone's full path, must add exactly that one entry.
            Ui.Answer(Sub() f.Button8.PerformClick(), Ui.Typed(a))
            Assert.Equal({a}, Items(f))
        End Using
    End Sub

    <Fact>
    Public Sub LoadFolderAddsItsAudioFilesOnly()
        Dim w = Ui.WorkDir()
        ' The folder holds a .wav, a .flac and a .txt. Only the two audio files are expected, in
        ' that order.
        Dim a = Ui.Tone(Path.Combine(w, "a.wav")), b = Ui.Tone(Path.Combine(w, "b.flac"))
        File.WriteAllText(Path.Combine(w, "c.txt"), "")
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            Ui.Answer(Sub() f.Button7.PerformClick(), Ui.Chosen(w))
            Assert.Equal({a, b}, Items(f))
        End Using
    End Sub

    <Fact>
    Public Sub DropKeepsSupportedFilesWithoutListedCharacters()
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            ' The expected list shows the rules case by case. "ré.wav" is dropped for its
            ' character, and .txt and .wma are dropped. The extension's case doesn't matter, and
            ' .cda, .ogg and .ape are kept.
            Dim files = {"/m/ré.wav", "/m/notes.txt", "/m/a.FLAC", "/m/b.Mp3", "/m/c.cda", "/m/d.ogg", "/m/e.ape", "/m/f.wma"}
            Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
            ' OnDragDrop is protected on Control, so reflection calls it on the list to raise
            ' DragDrop as a real drop would.
            GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.playlist, {drop})
            Assert.Equal({"/m/a.FLAC", "/m/b.Mp3", "/m/c.cda", "/m/d.ogg", "/m/e.ape"}, Items(f))
        End Using
    End Sub

    <Fact>
    Public Sub LoadPlaylistSplitsLinesAtStars()
        Ui.WorkDir()
        Dim pur = Path.Combine(Application.StartupPath, "playlist", "load" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".pur")
        ' The first line joins two entries with "*" and the second holds one, so three entries are
        ' expected in file order.
        File.WriteAllLines(pur, {"/m/a.wav*/m/b.mp3", "/m/c.ogg"})
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            Ui.Answer(Sub() f.Button6.PerformClick(), Ui.Typed(Path.GetFileName(pur)))
            Assert.Equal({"/m/a.wav", "/m/b.mp3", "/m/c.ogg"}, Items(f))
        End Using
        ' Deleted after the form is disposed, because the playlist folder is shared between tests.
        File.Delete(pur)
    End Sub

    <Fact>
    Public Sub SaveAsPlaylistWritesOneEntryALine()
        Ui.WorkDir()
        Dim name = "save" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Using f = Listed("/m/a.wav", "/m/b.mp3")
            Ui.Answer(Sub() f.Button10.PerformClick(), Ui.Typed(name))
            ' Saving under the typed name must give name & ".pur" in the program's playlist
            ' folder.
            Dim pur = Path.Combine(Application.StartupPath, "playlist", name & ".pur")
            Assert.Equal(Items(f), File.ReadAllLines(pur))
            File.Delete(pur)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveTakesOutTheSelectedEntries()
        Using f = Listed("a.wav", "b.wav", "c.wav", "d.wav")
            ' Indexes 1 and 2, "b.wav" and "c.wav", are selected together for the next step.
            f.playlist.SetSelected(1, True)
            f.playlist.SetSelected(2, True)
            f.Button12.PerformClick()
            Assert.Equal({"a.wav", "d.wav"}, Items(f))
        End Using
    End Sub

    <Fact>
    Public Sub UpMovesTheSelectedEntriesUp()
        Using f = Listed("a.wav", "b.wav", "c.wav", "d.wav")
            f.playlist.SetSelected(1, True)
            f.playlist.SetSelected(2, True)
            f.Button13.PerformClick()
            ' Each selected entry moves up one place as a block, so a,b,c,d becomes b,c,a,d.
            Assert.Equal({"b.wav", "c.wav", "a.wav", "d.wav"}, Items(f))
        End Using
    End Sub

    <Fact>
    Public Sub DownMovesTheSelectedEntriesDown()
        Using f = Listed("a.wav", "b.wav", "c.wav", "d.wav")
            f.playlist.SetSelected(1, True)
            f.playlist.SetSelected(2, True)
            f.Button14.PerformClick()
            ' The block moves down one place, so a,b,c,d becomes a,d,b,c.
            Assert.Equal({"a.wav", "d.wav", "b.wav", "c.wav"}, Items(f))
        End Using
    End Sub

    <Fact>
    Public Sub ClearListEmptiesIt()
        Using f = Listed("a.wav", "b.wav")
            f.Button9.PerformClick()
            Assert.Empty(f.playlist.Items)
        End Using
    End Sub

End Class
