Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>The playlist jobs: loading files, folders and playlists, saving, and editing the list.</summary>
Public Class PlaylistTests

    ''' <summary>A folder "music" in a new working folder: two supported files (one with an accented
    ''' name), one unsupported, and supported ones in sub-folders.</summary>
    Private Shared Function Music() As String
        ' Ui.WorkDir makes a new empty folder current, so every test starts from the same files
        ' and relative paths like "p.pur" resolve inside it.
        Dim m = Path.Combine(Ui.WorkDir(), "music")
        Directory.CreateDirectory(m & "/sub/e")
        ' The files are empty because these tests check only which paths reach the list. The name
        ' "a é.wav" checks spaces and accents, and it sorts before "c.ogg".
        For Each x In {"c.ogg", "a é.wav", "notes.txt", "sub/d.flac", "sub/e/f.mp3"}
            File.WriteAllText(m & "/" & x, "")
        Next
        Return m
    End Function

    <Fact>
    Public Sub LoadFileAddsASupportedFileAndDropsOthers()
        Dim m = Music()
        Using f = ConvertTests.Player()
            ' Each Answer call fills the click's file dialog by typing the path and pressing
            ' Enter. The first pick, notes.txt, must be dropped, so only the second pick shows in
            ' the list.
            Ui.Answer(AddressOf f.Button8.PerformClick, Ui.Typed(m & "/notes.txt"))
            Ui.Answer(AddressOf f.Button8.PerformClick, Ui.Typed(m & "/sub/d.flac"))
            Assert.Equal({m & "/sub/d.flac"}, ConvertTests.Entries(f))
        End Using
    End Sub

    <Fact>
    Public Sub LoadFolderAddsItsSupportedFilesSorted()
        Dim m = Music()
        Using f = ConvertTests.Player()
            ' Chosen walks the folder dialog's tree from "/" down to m. Only the two supported
            ' top-level files are expected, sorted. notes.txt and the sub-folders are left out.
            Ui.Answer(AddressOf f.Button7.PerformClick, Ui.Chosen(m))
            Assert.Equal({m & "/a é.wav", m & "/c.ogg"}, ConvertTests.Entries(f))
        End Using
    End Sub

    <Fact>
    Public Sub LoadFolderTreeAddsSubFoldersToo()
        Dim m = Music()
        Using f = ConvertTests.Player()
            Ui.Answer(AddressOf f.Button4.PerformClick, Ui.Chosen(m))
            ' Files in sub-folders come after the top-level ones, each level sorted by path.
            Assert.Equal({m & "/a é.wav", m & "/c.ogg", m & "/sub/d.flac", m & "/sub/e/f.mp3"}, ConvertTests.Entries(f))
        End Using
    End Sub

    <Fact>
    Public Sub DroppedFilesAreAddedSortedAfterTheList()
        Dim m = Music()
        Using f = ConvertTests.Player()
            f.playlist.Items.Add(m & "/c.ogg")
            ' Calls the list's protected drag handler through reflection and returns the Effect it
            ' left. The Effect starts as None, so only a handler that accepts the data changes it.
            Dim drop = Function(data As Object, name As String)
                           Dim e As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                           GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.playlist, {e})
                           Return e.Effect
                       End Function
            ' Plain text is not a file drop, so the Effect must stay None.
            Assert.Equal(DragDropEffects.None, drop(New DataObject(DataFormats.Text, "x"), "OnDragEnter"))
            ' The drop is deliberately unsorted and holds one unsupported file. It must be
            ' appended after "c.ogg" as a é.wav then sub/d.flac, with notes.txt dropped.
            Dim files As New DataObject(DataFormats.FileDrop, {m & "/sub/d.flac", m & "/notes.txt", m & "/a é.wav"})
            Assert.Equal(DragDropEffects.All, drop(files, "OnDragEnter"))
            drop(files, "OnDragDrop")
            Assert.Equal({m & "/c.ogg", m & "/a é.wav", m & "/sub/d.flac"}, ConvertTests.Entries(f))
        End Using
    End Sub

    <Fact>
    Public Sub SavedPlaylistLoadsBackAndStarSplitsALine()
        Dim w = Ui.WorkDir()
        Using f = ConvertTests.Player()
            ' These paths need not exist, because saving and loading handle only the text of the
            ' entries.
            f.playlist.Items.AddRange({"/m/a.wav", "/m/b é.flac", "/m/c.mp3"})
            Dim saved = ConvertTests.Entries(f)
            Ui.Answer(AddressOf f.Button10.PerformClick, Ui.Typed(w & "/p.pur"))
            ' The saved playlist holds one entry per line, in list order.
            Assert.Equal(saved, File.ReadAllLines("p.pur"))
            ' A line with "*" must load as two entries, d.ogg then e.ape.
            File.AppendAllText("p.pur", "/m/d.ogg*/m/e.ape" & vbCrLf)
            f.Button9.PerformClick()
            ' Button9 must empty the list, so the load that follows cannot pass by keeping old
            ' entries.
            Assert.Empty(ConvertTests.Entries(f))
            Ui.Answer(AddressOf f.Button6.PerformClick, Ui.Typed(w & "/p.pur"))
            Assert.Equal(saved.Concat({"/m/d.ogg", "/m/e.ape"}), ConvertTests.Entries(f))
        End Using
    End Sub

    ''' <summary>A list a, b, c, d with the given entries selected.</summary>
    Private Shared Function Listed(ParamArray selected() As Integer) As PurePlayer.Form1
        Dim f = ConvertTests.Player()
        f.playlist.Items.AddRange({"a", "b", "c", "d"})
        For Each i In selected
            f.playlist.SetSelected(i, True)
        Next
        Return f
    End Function

    <Fact>
    Public Sub RemoveTakesEverySelectedEntry()
        Using f = Listed(1, 2)
            ' Adding index 0 makes a, b and c selected, so only d should remain.
            f.playlist.SetSelected(0, True)
            f.Button12.PerformClick()
            Assert.Equal({"d"}, ConvertTests.Entries(f))
        End Using
    End Sub

    ''' <summary>
    ''' Both buttons are expected to move the selection up in the same way.
    ''' </summary>
    <Theory, InlineData(17), InlineData(13)>
    Public Sub UpMovesTheSelectionUpUnlessTheTopIsInIt(button As Integer)
        Using f = Listed(1, 2)
            Dim up = If(button = 17, f.Button17, f.Button13)
            up.PerformClick()
            Assert.Equal({"b", "c", "a", "d"}, ConvertTests.Entries(f))
            ' The selection moves with the entries it held.
            Assert.Equal({"b", "c"}, f.playlist.SelectedItems.Cast(Of String)())
            ' Now b is at the top and selected, so a second click must change nothing.
            up.PerformClick()
            Assert.Equal({"b", "c", "a", "d"}, ConvertTests.Entries(f))
        End Using
    End Sub

    <Fact>
    Public Sub DownMovesTheSelectionDownUnlessTheLastIsInIt()
        Using f = Listed(1, 2)
            f.Button16.PerformClick()
            Assert.Equal({"a", "d", "b", "c"}, ConvertTests.Entries(f))
            f.playlist.ClearSelected()
            ' Indexes 1 and 3 now hold d and c, and c is last, so the move must do nothing.
            f.playlist.SetSelected(1, True)
            f.playlist.SetSelected(3, True)
            f.Button16.PerformClick()
            Assert.Equal({"a", "d", "b", "c"}, ConvertTests.Entries(f))
        End Using
    End Sub

    <Fact>
    Public Sub SelectAllSelectsEveryEntry()
        ' Only c starts selected, so the button must add a, b and d.
        Using f = Listed(2)
            f.selectall.PerformClick()
            Assert.Equal({"a", "b", "c", "d"}, f.playlist.SelectedItems.Cast(Of String)())
        End Using
    End Sub

End Class
