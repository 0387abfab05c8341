' Keeps the playlist ListBox, whose entries are file path strings, and the buttons that edit it.
' check_track sorts an entry into 2 (reject), 1 or 0, and check_playlist uses that to prune the
' list after a file is added. Other handlers clear the list, save it as a .pur text file, open the
' readme, remove the selected entries and play on double-click, while goup and godown shift
' selected entries by one place. The ListBox selection is the shared state: several routines move
' the selection from index to index and read SelectedItem, so they change what the user had
' selected.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes index i, or the current selection when i is -1, and returns 1, 0 or 2. The character
    ''' test runs first, so "é.mp3" returns 1 without reaching the extension test, "Song.Mp3"
    ''' returns 0 and "notes.txt" returns 2.
    ''' </summary>
    Public Function check_track(ByVal i As Integer) As Integer
        Dim value As String
        If i = -1 Then
            value = playlist.SelectedItem
        Else
            value = playlist.Items(i)
        End If
        ' Any occurrence, anywhere in the path, of one of the codes passed to Chr here or of one
        ' of the accented letters below makes the entry a 1, whatever its extension.
        If value Like "*" & Chr(129) & "*" _
            Or value Like "*" & Chr(130) & "*" _
            Or value Like "*" & Chr(132) & "*" _
            Or value Like "*" & Chr(133) & "*" _
            Or value Like "*" & Chr(135) & "*" _
            Or value Like "*" & Chr(136) & "*" _
            Or value Like "*" & Chr(137) & "*" _
            Or value Like "*" & Chr(138) & "*" _
            Or value Like "*" & Chr(139) & "*" _
            Or value Like "*" & Chr(140) & "*" _
            Or value Like "*" & Chr(141) & "*" _
            Or value Like "*" & Chr(142) & "*" _
            Or value Like "*" & Chr(143) & "*" _
            Or value Like "*" & Chr(144) & "*" _
            Or value Like "*" & Chr(147) & "*" _
            Or value Like "*" & Chr(148) & "*" _
            Or value Like "*" & Chr(149) & "*" _
            Or value Like "*" & Chr(150) & "*" _
            Or value Like "*" & Chr(151) & "*" _
            Or value Like "*" & Chr(152) & "*" _
            Or value Like "*" & Chr(153) & "*" _
            Or value Like "*" & Chr(154) & "*" _
            Or value Like "*" & Chr(160) & "*" _
            Or value Like "*" & Chr(161) & "*" _
            Or value Like "*" & Chr(162) & "*" _
            Or value Like "*" & Chr(163) & "*" _
            Or value Like "*" & Chr(164) & "*" _
            Or value Like "*" & Chr(165) & "*" _
            Or value Like "*à*" _
            Or value Like "*è*" _
            Or value Like "*é*" _
            Or value Like "*ê*" _
            Or value Like "*ç*" _
            Or value Like "*ä*" _
            Or value Like "*á*" _
            Or value Like "*Ì*" _
            Or value Like "*À*" _
            Or value Like "*Á*" _
            Or value Like "*Â*" _
            Or value Like "*È*" _
            Or value Like "*É*" _
            Or value Like "*Ê*" _
            Or value Like "*Í*" _
            Or value Like "*Î*" _
            Or value Like "*ö*" Then Return 1
        ' Only the end of the string counts, so "a.mp3.bak" is not a 0. Every letter casing of
        ' each extension is written out, so the result does not turn on case.
        If value Like "*.cda" _
            Or value Like "*.Cda" _
            Or value Like "*.cDa" _
            Or value Like "*.cdA" _
            Or value Like "*.CDa" _
            Or value Like "*.cDA" _
            Or value Like "*.CdA" _
            Or value Like "*.CDA" _
            Or value Like "*.cue" _
            Or value Like "*.Cue" _
            Or value Like "*.cUe" _
            Or value Like "*.cuE" _
            Or value Like "*.CUe" _
            Or value Like "*.cUE" _
            Or value Like "*.CuE" _
            Or value Like "*.CUE" _
            Or value Like "*.wav" _
            Or value Like "*.Wav" _
            Or value Like "*.wAv" _
            Or value Like "*.waV" _
            Or value Like "*.WAv" _
            Or value Like "*.wAV" _
            Or value Like "*.WaV" _
            Or value Like "*.WAV" _
            Or value Like "*.mp3" _
            Or value Like "*.Mp3" _
            Or value Like "*.mP3" _
            Or value Like "*.MP3" _
            Or value Like "*.mP3" _
            Or value Like "*.Mp3" _
            Or value Like "*.ape" _
            Or value Like "*.Ape" _
            Or value Like "*.aPe" _
            Or value Like "*.apE" _
            Or value Like "*.APe" _
            Or value Like "*.aPE" _
            Or value Like "*.ApE" _
            Or value Like "*.APE" _
            Or value Like "*.ogg" _
            Or value Like "*.Ogg" _
            Or value Like "*.oGg" _
            Or value Like "*.ogG" _
            Or value Like "*.OGg" _
            Or value Like "*.oGG" _
            Or value Like "*.OgG" _
            Or value Like "*.OGG" _
            Or value Like "*.flac" _
            Or value Like "*.Flac" _
            Or value Like "*.fLac" _
            Or value Like "*.flAc" _
            Or value Like "*.flaC" _
            Or value Like "*.FLac" _
            Or value Like "*.FlAc" _
            Or value Like "*.FlaC" _
            Or value Like "*.fLAc" _
            Or value Like "*.fLaC" _
            Or value Like "*.flAC" _
            Or value Like "*.FLAc" _
            Or value Like "*.FlAC" _
            Or value Like "*.FLaC" _
            Or value Like "*.fLAC" _
            Or value Like "*.FLAC" _
            Or value Like "*.wma" _
            Or value Like "*.Wma" _
            Or value Like "*.wMa" _
            Or value Like "*.wmA" _
            Or value Like "*.WMa" _
            Or value Like "*.wMA" _
            Or value Like "*.WmA" _
            Or value Like "*.WMA" _
            Or value Like "*.aac" _
            Or value Like "*.Aac" _
            Or value Like "*.aAc" _
            Or value Like "*.aaC" _
            Or value Like "*.AAc" _
            Or value Like "*.aAC" _
            Or value Like "*.AaC" _
            Or value Like "*.AAC" _
            Or value Like "*.m4a" _
            Or value Like "*.M4a" _
            Or value Like "*.m4A" _
            Or value Like "*.M4A" _
            Or value Like "*.mpc" _
            Or value Like "*.Mpc" _
            Or value Like "*.mPc" _
            Or value Like "*.mpC" _
            Or value Like "*.MPc" _
            Or value Like "*.mPC" _
            Or value Like "*.MpC" _
            Or value Like "*.MPC" _
            Then Return 0
        ' Entries with neither a listed character nor a listed extension fall through to 2, the
        ' value check_playlist removes.
        Return 2
    End Function

    ''' <summary>
    ''' Ends with nothing selected.
    ''' </summary>
    Private Sub check_playlist()
        Dim counter As Integer = 0
        ' Count is read again on each pass, so the loop stops correctly as entries are removed.
        While counter <= (playlist.Items.Count - 1)
            playlist.ClearSelected()
            ' check_track(-1) reads SelectedItem, so the entry must be selected before it is
            ' tested.
            playlist.SelectedIndex = counter
            If check_track(-1) = 2 Then
                ' The counter is not advanced here because the next entry shifts into the same
                ' index. For example, with [a.mp3, b.txt, c.wav], b.txt is removed at index 1 and
                ' c.wav is then tested at index 1.
                playlist.Items.Remove(playlist.SelectedItem)
                playlist.Refresh()
            Else
                counter += 1
            End If
        End While
        playlist.ClearSelected()
        playlist.Refresh()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Using myopenfiledialog As New OpenFileDialog
            myopenfiledialog.Filter = "All files (*.*)|*.*"
            myopenfiledialog.Title = "Select File"
            If myopenfiledialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                playlist.Items.Add(myopenfiledialog.FileName)
            End If
            ' Runs even when the dialog is cancelled, and it checks the whole list, so a newly
            ' added file of an unlisted type is removed straight away.
            check_playlist()
        End Using
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        playlist.Items.Clear()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim myStream As Stream
        Dim i As Integer
        Dim currentDir As String
        Dim saveFileDialog1 As New SaveFileDialog()
        ' The dialog opens in the "playlist" folder beside the executable.
        currentDir = Application.StartupPath & "\playlist"
        saveFileDialog1.InitialDirectory = currentDir
        saveFileDialog1.Title = "Specify File"
        saveFileDialog1.Filter = "Pur files (*.pur)|*.pur"
        saveFileDialog1.FilterIndex = 2
        saveFileDialog1.RestoreDirectory = True

        ' Writes one entry per line in list order. Each entry is selected in turn, so the last
        ' entry is left selected.
        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            myStream = saveFileDialog1.OpenFile()
            ' Disposing the writer also closes the stream that OpenFile returned.
            Using writer As StreamWriter = New StreamWriter(myStream)
                For i = 0 To playlist.Items.Count() - 1
                    playlist.ClearSelected()
                    playlist.SelectedIndex = i
                    writer.WriteLine(playlist.SelectedItem)
                Next
                writer.Close()
            End Using
        End If
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Dim currentDir As String = Application.StartupPath
        ' The quotes, Chr(34), keep a start-up path that contains spaces as a single argument to
        ' notepad.
        currentDir = "notepad " & Chr(34) & currentDir & "\readme.txt" & Chr(34)
        ' With Wait set to True, Shell blocks until Notepad exits, so the form does not respond
        ' until then.
        Shell(currentDir, AppWinStyle.NormalFocus, True)
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' The last selected entry goes first, which also drops it from SelectedItems, so the
        ' loop ends once nothing is selected. Going from the bottom keeps the entries still
        ' selected where they were (Mono's ListBox does not move the selection of the entries
        ' below a removed one, so removing the first selected entry unselected or misselected them).
        Do While playlist.SelectedItems.Count > 0
            playlist.Items.RemoveAt(playlist.SelectedIndices(playlist.SelectedIndices.Count - 1))
        Loop
        playlist.Refresh()
    End Sub

    Private Sub goup()
        Dim i As Integer
        ' Copies the selected indices first, because each move below changes the selection.
        Dim indices(playlist.SelectedIndices.Count) As Integer
        Dim counter As Integer = 0
        For Each i In playlist.SelectedIndices
            indices(counter) = i
            counter += 1
        Next
        ' SelectedIndices is in ascending order, so entries move top first: with {2,3} selected,
        ' the entry at 2 goes to 1, then the entry at 3 goes to 2.
        For i = 0 To counter - 1
            ' Only the first index can be 0, and then none of the selected entries move, so the
            ' block keeps its order.
            If indices(i) = 0 Then
                Exit Sub
            End If
            Dim selectedItemValue = playlist.Items(indices(i))
            If selectedItemValue IsNot Nothing Then
                playlist.Items.RemoveAt(indices(i))
                ' Removing the entry at k and inserting it at k-1 swaps it with the entry above
                ' it. Setting SelectedItem reselects it at its new place.
                playlist.Items.Insert(indices(i) - 1, selectedItemValue)
                playlist.SelectedItem = selectedItemValue
            End If
        Next
    End Sub

    Private Sub godown()
        Dim i As Integer
        Dim indices(playlist.SelectedIndices.Count) As Integer
        Dim counter As Integer = 0
        For Each i In playlist.SelectedIndices
            indices(counter) = i
            counter += 1
        Next
        ' Works bottom first, mirroring goup, so each lower entry moves before the one above it
        ' takes its place: with {3,4} selected, 4 goes to 5, then 3 goes to 4.
        For i = counter - 1 To 0 Step -1
            ' The last index is checked first, so when it is already at the end, nothing moves.
            If indices(i) = (playlist.Items.Count() - 1) Then
                Exit Sub
            End If
            Dim selectedItemValue = playlist.Items(indices(i))
            If selectedItemValue IsNot Nothing Then
                playlist.Items.RemoveAt(indices(i))
                ' Inserting at k+1 after removing at k swaps the entry with the one below it.
                playlist.Items.Insert(indices(i) + 1, selectedItemValue)
                playlist.SelectedItem = selectedItemValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' It repaints the list before play() runs.
    ''' </summary>
    Private Sub playlist_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles playlist.DoubleClick
        playlist.Refresh()
        play()
    End Sub

End Class
