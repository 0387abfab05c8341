' Plays audio CD tracks and audio files, and rips CDs, by building command lines for batch scripts
' in the application's startup folder and running them through Shell, with the form hidden while a
' script runs. The list box named playlist is the playlist: it is filled from CD file listings,
' dropped files, a chosen folder or file, a saved .pur file, or the temp folder that the rip
' scripts fill, and check_playlist prunes some of these sources. The play and rip loops select one
' entry, run a script for it, and go on only while a file named chk exists in the startup folder
' after the script returns. The scripts therefore signal "continue" by leaving that file in place.
' Many methods read an entry by setting SelectedIndex and reading SelectedItem, so running them
' changes the user's selection.
Imports System.IO
Imports System.Reflection

Public Class Form1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Any runtime error jumps to the done label, so the form is shown again instead of staying
        ' hidden.
        On Error GoTo done
        ' Like "[A-Za-z]" matches exactly one letter, so "e" passes while "ef" or "e:" is
        ' rejected.
        If driveletter.Text = "" Or Not driveletter.Text Like "[A-Za-z]" Then
            MsgBox("Please enter the desired CD Drive Letter")
            Exit Sub
        End If

        ' Dir returns an empty string when the path is missing, so the drive is treated as holding
        ' an audio CD only if Track01.cda is listed in its root.
        If Dir(driveletter.Text & ":\Track01.cda") = "" Then
            MsgBox("Please insert an Audio CD on drive " & driveletter.Text)
            Exit Sub
        End If

        Dim appdir As String
        Dim par As String
        appdir = Application.StartupPath
        ' With the startup folder C:\App and the letter e, this gives "C:\App\playcdall.bat" e;
        ' the quotes keep a path containing spaces as one argument.
        par = """" & appdir & "\playcdall.bat"" " & driveletter.Text
        Me.Visible() = False
        ' Wait is True, so this call blocks until the script exits, and only then does execution
        ' fall through to done and show the form.
        Shell(par, AppWinStyle.NormalFocus, True)
done:
        Me.Visible() = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error GoTo done
        ' Only an empty value is rejected here; any other text goes on to the Dir check and is
        ' then used as the drive prefix.
        If driveletter.Text = "" Then
            MsgBox("Please enter the desired CD Drive Letter")
            Exit Sub
        End If

        If Dir(driveletter.Text & ":\Track01.cda") = "" Then
            MsgBox("Please insert an Audio CD on drive " & driveletter.Text)
            Exit Sub
        End If

        ' Sorted by name, the order in which Windows lists them, so track order is kept.
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(driveletter.Text + ":").OrderBy(Function(x) x, StringComparer.Ordinal)
            ' The entry is the track's file name: "E:\Track01.cda" gives "Track01.cda".
            playlist.Items.Add(Path.GetFileName(foundFile))
        Next
' Errors end the handler silently; entries added before the error stay in the list.
done:
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        playlist.Items.Clear()
        repeatall.Checked = False
        repeatone.Checked = False
        ' The drive letter box starts as e on every load, and both repeat options start off.
        driveletter.Text = "e"
    End Sub

    Private Sub playlist_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles playlist.DragEnter
        ' Only file drops are accepted, so other dragged data shows the no-drop cursor and never
        ' reaches playlist_DragDrop.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else

            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub playlist_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles playlist.DragDrop
        Dim filePaths As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        Dim i As Integer
        For i = 0 To filePaths.Length - 1
            ' Dropped items are added as full paths; check_playlist then removes those it does not
            ' accept.
            playlist.Items.Add(filePaths(i))
        Next i
        check_playlist()
    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim fieldArray As String()

        Dim dir As String
        dir = Application.StartupPath
        dir = dir & "\playlist"
        Using fd As OpenFileDialog = New OpenFileDialog()
            fd.InitialDirectory = dir
            fd.Filter = "Pur files (*.pur)|*.pur"
            fd.Title = "Select File"

            ' Each line of the chosen file is split on "*" and every field becomes its own entry.
            ' A file written by Button10_Click has one path per line and no "*", so each line
            ' returns as one entry. Loaded entries are not passed through check_playlist.
            If fd.ShowDialog() = DialogResult.OK Then
                ' Open the file and read it's contents:
                Using fs As New FileIO.TextFieldParser( _
                  fd.FileName)
                    ' Set the type to delimited:
                    fs.TextFieldType = FileIO.FieldType.Delimited
                    ' Set the delimiter to the * character:
                    fs.SetDelimiters("*")
                    ' Cycle through the parsed fields, adding
                    ' them to the playlist listbox on their 
                    ' own line.

                    While Not fs.EndOfData
                        Try
                            fieldArray = fs.ReadFields()
                            For Each entry As String In fieldArray
                                playlist.Items.Add(entry)
                            Next
                        Catch ex As FileIO.MalformedLineException
                            ' A line that TextFieldParser cannot parse is reported and skipped,
                            ' and reading continues with the next line.
                            MsgBox("Line " & ex.Message & _
                              "is not valid and will be skipped.")
                        End Try
                    End While
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' This kills any running helper script by image name, whichever mode started it, and the
    ''' player, ripper and decoder that the scripts run: a batch script runs under the command
    ''' interpreter, not under its own name, and ends when its player ends.
    ''' </summary>
    Private Sub Stopplay()
        Dim par As String
        ' Gives TASKKILL /F /IM "pureplayer.bat " so that the process is ended forcibly and
        ' matched by image name. Each kill waits for TASKKILL to finish before the next one runs.
        par = "TASKKILL /F /IM " & """pureplayer.bat " & """"
        Shell(par, AppWinStyle.MinimizedNoFocus, True)
        par = "TASKKILL /F /IM " & """playcdall.bat " & """"
        Shell(par, AppWinStyle.MinimizedNoFocus, True)

        par = "TASKKILL /F /IM " & """ripallcd.bat " & """"
        Shell(par, AppWinStyle.MinimizedNoFocus, True)

        par = "TASKKILL /F /IM " & """playcdtrack.bat " & """"
        Shell(par, AppWinStyle.MinimizedNoFocus, True)

        ' After the script names, the player, ripper and decoder executables are ended the same
        ' way.
        par = "TASKKILL /F /IM " & """play.exe " & """"
        Shell(par, AppWinStyle.MinimizedNoFocus, True)
        par = "TASKKILL /F /IM " & """freaccmd.exe " & """"
        Shell(par, AppWinStyle.MinimizedNoFocus, True)
        par = "TASKKILL /F /IM " & """MAC.exe " & """"
        Shell(par, AppWinStyle.MinimizedNoFocus, True)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        On Error GoTo done

        Dim ripped, todo As Integer


        If driveletter.Text = "" Or Not driveletter.Text Like "[A-Za-z]" Then
            MsgBox("Please enter the desired CD Drive Letter")
            Exit Sub
        End If

        If Dir(driveletter.Text & ":\Track01.cda") = "" Then
            MsgBox("Please insert an Audio CD on drive " & driveletter.Text)
            Exit Sub
        End If
        Dim appdir As String
        Dim par As String
        appdir = Application.StartupPath
        par = """" & appdir & "\ripallcd.bat"" " & driveletter.Text
        Me.Visible() = False

        ' Blocks until ripallcd.bat has finished ripping the whole CD.
        Shell(par, AppWinStyle.NormalFocus, True)

        ' A file named rip in the startup folder must exist after the script returns; without it,
        ' the form is shown again and nothing is played.
        If Dir(appdir & "\rip") = "" Then
            Me.Visible() = True
            Exit Sub
        End If

        Dim di As New IO.DirectoryInfo(appdir & "\temp\")
        ' The ripped files in the temp folder are appended as full paths after any entries already
        ' in the list.
        Dim aryFi As IO.FileInfo() = di.GetFiles()
        ' Sorted by name, the order in which Windows lists them, so track order is kept.
        Array.Sort(aryFi, Function(x, y) String.CompareOrdinal(x.Name, y.Name))
        Dim fi As IO.FileInfo

        For Each fi In aryFi
            playlist.Items.Add(fi.FullName)
        Next
        todo = 0
        ripped = 0

        ' Plays entries in order and wraps at the end. With 3 entries, ripped becomes 3 after
        ' index 2, and the next pass resets it to 0. The loop ends only when chk is absent after a
        ' script returns.
        Do Until todo = 123
            If ripped = playlist.Items.Count Then
                ripped = 0
            End If

            Dim selitem As String
            playlist.ClearSelected()
            ' Selecting the entry both shows the current track and supplies SelectedItem for the
            ' command line.
            playlist.SelectedIndex = ripped
            selitem = playlist.SelectedItem
            par = """" & appdir & "\pureplayer.bat"" """ & selitem & """"
            Shell(par, AppWinStyle.NormalFocus, True)

            If Dir(appdir & "\chk") <> "" Then
                todo = 0
            Else
                todo = 123
            End If

            ripped = ripped + 1
        Loop
done:
        Me.Visible() = True
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        On Error GoTo done

        Dim ripped, todo As Integer
        If driveletter.Text = "" Or Not driveletter.Text Like "[A-Za-z]" Then
            MsgBox("Please enter the desired CD Drive Letter")
            Exit Sub
        End If

        If Dir(driveletter.Text & ":\Track01.cda") = "" Then
            MsgBox("Please insert an Audio CD on drive " & driveletter.Text)
            Exit Sub
        End If
        Dim appdir As String
        Dim par As String
        appdir = Application.StartupPath
        par = """" & appdir & "\ripfirsttrack.bat"" " & driveletter.Text
        Me.Visible() = False
        ' Ripping the first track runs synchronously, so playback can start as soon as one ripped
        ' file exists.
        Shell(par, AppWinStyle.NormalFocus, True)

        If Dir(appdir & "\rip") = "" Then
            Me.Visible() = True
            Exit Sub
        End If

        par = """" & appdir & "\ripresttracks.bat"" " & driveletter.Text
        ' Wait is False, so the remaining tracks rip in the background while the loop below plays
        ' what is already in temp.
        Shell(par, AppWinStyle.NormalNoFocus, False)

        Dim di As New IO.DirectoryInfo(appdir & "\temp\")
        Dim aryFi As IO.FileInfo() = di.GetFiles()
        ' Sorted by name, the order in which Windows lists them, so track order is kept.
        Array.Sort(aryFi, Function(x, y) String.CompareOrdinal(x.Name, y.Name))
        Dim fi As IO.FileInfo


        For Each fi In aryFi
            playlist.Items.Add(fi.FullName)
        Next

        todo = 0
        ripped = 0

        Do Until todo = 123
            If ripped = playlist.Items.Count Then
                ripped = 0
            End If

            Dim selitem As String
            playlist.ClearSelected()
            playlist.SelectedIndex = ripped
            selitem = playlist.SelectedItem
            par = """" & appdir & "\pureplayer.bat"" """ & selitem & """"
            Shell(par, AppWinStyle.NormalFocus, True)
            If Dir(appdir & "\chk") <> "" Then
                todo = 0
            Else
                todo = 123
            End If

            ripped = ripped + 1
            ' After each track, the list is rebuilt from temp so newly ripped files appear. The
            ' Clear also drops any entries that came from other sources, and ripped then indexes
            ' the rebuilt list.
            aryFi = di.GetFiles()
            Array.Sort(aryFi, Function(x, y) String.CompareOrdinal(x.Name, y.Name))
            playlist.Items.Clear()
            For Each fi In aryFi
                playlist.Items.Add(fi.FullName)
            Next
            playlist.Refresh()
        Loop

done:
        Me.Visible() = True
    End Sub


    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
        With fbd
            .RootFolder = Environment.SpecialFolder.MyComputer
            .Description = "Select the source directory"

            If .ShowDialog() = DialogResult.OK Then
                ' The chosen folder's files are read without its subfolders, then appended in name
                ' order and pruned by check_playlist.
                Dim di As New IO.DirectoryInfo(.SelectedPath)
                Dim aryFi As IO.FileInfo() = di.GetFiles()
                ' Sorted by name, the order in which Windows lists them, so track order is kept.
                Array.Sort(aryFi, Function(x, y) String.CompareOrdinal(x.Name, y.Name))
                Dim fi As IO.FileInfo

                For Each fi In aryFi
                    playlist.Items.Add(fi.FullName)
                Next
                check_playlist()
            End If
        End With
    End Sub

    Private Sub check_playlist()
        Dim check As Integer
        Dim playitem As String

        check = 0
        ' check advances only when an entry is kept; after a removal, the next entry moves into
        ' the same index. For a.mp3, b.txt, c.wav, index 0 is kept, b.txt is removed at index 1,
        ' and c.wav is then kept at index 1.
        Do While check <= playlist.Items.Count - 1

            playlist.ClearSelected()
            playlist.SelectedIndex = check
            playitem = playlist.SelectedItem

            ' An entry containing any character in this set is removed, whatever its extension.
            If playitem Like "*" & Chr(129) & "*" Or playitem Like "*" & Chr(130) & "*" Or playitem Like "*" & Chr(132) & "*" Or playitem Like "*" & Chr(133) & "*" Or _
          playitem Like "*" & Chr(135) & "*" Or playitem Like "*" & Chr(136) & "*" Or playitem Like "*" & Chr(137) & "*" Or playitem Like "*" & Chr(138) & "*" Or _
          playitem Like "*" & Chr(139) & "*" Or playitem Like "*" & Chr(140) & "*" Or playitem Like "*" & Chr(141) & "*" Or playitem Like "*" & Chr(142) & "*" Or _
          playitem Like "*" & Chr(143) & "*" Or playitem Like "*" & Chr(144) & "*" Or playitem Like "*" & Chr(147) & "*" Or playitem Like "*" & Chr(148) & "*" Or _
          playitem Like "*" & Chr(149) & "*" Or playitem Like "*" & Chr(150) & "*" Or playitem Like "*" & Chr(151) & "*" Or playitem Like "*" & Chr(152) & "*" Or _
          playitem Like "*" & Chr(153) & "*" Or playitem Like "*" & Chr(154) & "*" Or playitem Like "*" & Chr(160) & "*" Or playitem Like "*" & Chr(161) & "*" Or _
          playitem Like "*" & Chr(162) & "*" Or playitem Like "*" & Chr(163) & "*" Or playitem Like "*" & Chr(164) & "*" Or playitem Like "*" & Chr(165) & "*" Or _
          playitem Like "*à*" Or playitem Like "*è*" Or playitem Like "*é*" Or playitem Like "*ê*" Or playitem Like "*ç*" Or _
          playitem Like "*ä*" Or playitem Like "*á*" Or playitem Like "*Ì*" Or playitem Like "*À*" Or playitem Like "*Á*" Or _
          playitem Like "*Â*" Or playitem Like "*È*" Or playitem Like "*É*" Or playitem Like "*Ê*" Or playitem Like "*Í*" Or playitem Like "*Î*" Then

                playlist.Items.Remove(playlist.SelectedItem)
                playlist.Refresh()

            ElseIf playitem Like "*.cda" Or playitem Like "*.Cda" Or playitem Like "*.cDa" Or playitem Like "*.cdA" Or playitem Like "*.CDa" Or playitem Like "*.cDA" Or playitem Like "*.CdA" Or playitem Like "*.CDA" Or _
            playitem Like "*.wav" Or playitem Like "*.Wav" Or playitem Like "*.wAv" Or playitem Like "*.waV" Or playitem Like "*.WAv" Or playitem Like "*.wAV" Or playitem Like "*.WaV" Or playitem Like "*.WAV" Or _
            playitem Like "*.mp3" Or playitem Like "*.Mp3" Or playitem Like "*.mP3" Or playitem Like "*.MP3" Or playitem Like "*.mP3" Or playitem Like "*.Mp3" Or _
            playitem Like "*.ape" Or playitem Like "*.Ape" Or playitem Like "*.aPe" Or playitem Like "*.apE" Or playitem Like "*.APe" Or playitem Like "*.aPE" Or playitem Like "*.ApE" Or playitem Like "*.APE" Or _
            playitem Like "*.ogg" Or playitem Like "*.Ogg" Or playitem Like "*.oGg" Or playitem Like "*.ogG" Or playitem Like "*.OGg" Or playitem Like "*.oGG" Or playitem Like "*.OgG" Or playitem Like "*.OGG" Or _
            playitem Like "*.flac" Or playitem Like "*.Flac" Or playitem Like "*.fLac" Or playitem Like "*.flAc" Or playitem Like "*.flaC" Or playitem Like "*.FLac" Or playitem Like "*.FlAc" Or playitem Like "*.FlaC" Or playitem Like "*.fLAc" Or playitem Like "*.fLaC" Or playitem Like "*.flAC" Or playitem Like "*.FLAc" Or playitem Like "*.FlAC" Or playitem Like "*.fLAC" Or playitem Like "*.FLaC" Or playitem Like "*.FLAC" Then
                ' Reached only when the entry ends in one of the extension spellings listed above.
                check = check + 1
            Else
                ' Every other entry is removed, and check stays where it is so that the entry
                ' moving into this index is tested next.
                playlist.Items.Remove(playlist.SelectedItem)
                playlist.Refresh()
            End If

        Loop
        ' Clears the selection left on the last scanned entry.
        playlist.ClearSelected()
        playlist.Refresh()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Using fd As OpenFileDialog = New OpenFileDialog()
            fd.Filter = "All files (*.*)|*.*"
            fd.Title = "Select File"
            If fd.ShowDialog() = DialogResult.OK Then
                playlist.Items.Add(fd.FileName)
            End If
            ' Runs even when the dialog is cancelled, so the existing entries are re-checked too.
            check_playlist()
        End Using
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        playlist.Items.Clear()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim i As Integer


        Dim myStream As Stream
        Dim saveFileDialog1 As New SaveFileDialog()
        Dim dir As String
        dir = Application.StartupPath
        dir = dir & "\playlist"
        With saveFileDialog1
            .InitialDirectory = dir
            .Title = "Specify File"
            .Filter = "Pur files (*.pur)|*.pur"
            .FilterIndex = 2
            .RestoreDirectory = True
        End With

        If (saveFileDialog1.ShowDialog() = DialogResult.OK) Then
            ' OpenFile creates the chosen file, or overwrites it if it exists.
            myStream = saveFileDialog1.OpenFile()

            Using sw As New StreamWriter(myStream)
                For i = 0 To playlist.Items.Count - 1
                    playlist.ClearSelected()
                    playlist.SelectedIndex = i
                    ' Writes one entry per line, which Button6_Click reads back as one entry each.
                    sw.WriteLine(playlist.SelectedItem)
                Next
                sw.Close()
            End Using
        End If
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Dim dir As String
        Dim par As String
        dir = Application.StartupPath
        par = "notepad " & """" & dir & "\readme.txt"""
        ' Wait is True, so the form does not respond until the readme window is closed.
        Shell(par, AppWinStyle.NormalFocus, True)
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' The last selected entry goes first, so the entries still selected stay where they were
        ' (Mono's ListBox does not move the selection of the entries below a removed one). The
        ' loop repeats until nothing is selected.
        Do Until playlist.SelectedItems.Count <= 0
            playlist.Items.RemoveAt(playlist.SelectedIndices(playlist.SelectedIndices.Count - 1))
        Loop
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dim length, i As Integer
        ' This holds one slot for each selected index.
        Dim selecteditems(playlist.SelectedIndices.Count), selindex2 As Integer
        Dim selitem


        ' The indices are copied first because the moves below change the list and its selection.
        ' SelectedIndices lists them in ascending order.
        For Each selindex2 In playlist.SelectedIndices
            selecteditems(length) = selindex2
            length = length + 1
        Next

        For i = 0 To length - 1
            ' If index 0 is selected, it comes first and the handler returns before moving
            ' anything. Selecting 0 and 3 moves nothing.
            If selecteditems(i) = 0 Then
                Exit Sub
            End If
            selitem = playlist.Items(selecteditems(i))
            If selitem IsNot Nothing Then
                playlist.Items.RemoveAt(selecteditems(i))
                ' Removing and then inserting one place higher leaves every index above the old
                ' position unchanged. Working in ascending order therefore keeps the recorded
                ' indices valid: with 2 and 3 selected, 2 moves to 1, then 3 moves to 2.
                playlist.Items.Insert(selecteditems(i) - 1, selitem)
                playlist.SelectedItem = selitem
            End If
        Next

    End Sub

    Private Sub olddown()
        Dim selindex As Integer
        Dim selitem
        selindex = playlist.SelectedIndex
        selitem = playlist.SelectedItem
        ' Requires exactly one selected entry, then moves it one place down and selects it again.
        If playlist.SelectedItems.Count <> 1 Then
            MsgBox("Please select one file")
            Exit Sub
        End If
        If selitem IsNot Nothing Then
            playlist.Items.RemoveAt(selindex)
            playlist.Items.Insert(selindex + 1, selitem)
            playlist.SelectedItem = selitem
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim length, i As Integer
        Dim selecteditems(playlist.SelectedIndices.Count), selindex2 As Integer
        Dim selitem
        For Each selindex2 In playlist.SelectedIndices
            selecteditems(length) = selindex2
            length = length + 1
        Next

        ' Works from the highest index downward, so a move never shifts a lower recorded index. If
        ' the highest selected entry is already last, nothing moves; with 6 entries, selecting 4
        ' and 5 moves neither.
        For i = length - 1 To 0 Step -1
            If selecteditems(i) = playlist.Items.Count - 1 Then
                Exit Sub
            End If
            selitem = playlist.Items(selecteditems(i))
            If selitem IsNot Nothing Then
                playlist.Items.RemoveAt(selecteditems(i))
                playlist.Items.Insert(selecteditems(i) + 1, selitem)
                playlist.SelectedItem = selitem
            End If
        Next

    End Sub

    Private Sub playlist_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles playlist.DoubleClick
        play()
    End Sub

    Private Sub play()

        Dim int_chk, track, istart, iend, SelectedIndex As Integer
        ' i_playwait starts at 5000 and is moved up or down once per track in the file loop;
        ' reaching 5030 ends playback.
        Dim i_playwait As Integer = 5000
        Dim file_Ext As String
        Dim item As String
        Dim appdir As String
        Dim par As String

        If playlist.SelectedItems.Count <> 1 Then
            MsgBox("Please select one file to play")
            Exit Sub
        End If
        appdir = Application.StartupPath
        item = playlist.SelectedItem

        Me.Visible() = False

        ' The extension and track number are read by position. "Track01.cda" has "." at 8, giving
        ' ".cda" and "01". "E:\Track01.cda" has "." at 11, giving ".cda" and "01". For other
        ' paths, file_Ext is whatever four characters sit at 11, so they take the file branch.
        If Mid(item, 8, 1) = "." Then
            file_Ext = Mid(item, 8, 4)
            item = Mid(item, 6, 2)
        Else
            file_Ext = Mid(item, 11, 4)
            item = Mid(item, 9, 2)
        End If

        ' CD tracks 
        If file_Ext = ".cda" Then
            ' This error handler is set only inside the CD branch; errors in the file branch are
            ' not sent to done.
            On Error GoTo done
            If driveletter.Text = "" Or Not driveletter.Text Like "[A-Za-z]" Then
                MsgBox("Please enter the desired CD Drive Letter")
                Me.Visible() = True
                Exit Sub
            End If
            If Dir(driveletter.Text & ":\Track01.cda") = "" Then
                MsgBox("Please insert an Audio CD on drive " & driveletter.Text)
                Me.Visible() = True
                Exit Sub
            End If

            ' The time is concatenated without padding, so 14:05:09 gives "1459", which is stored
            ' as 1459.
            iend = Date.Now.Hour & Date.Now.Minute & Date.Now.Second
            int_chk = 0
            SelectedIndex = playlist.SelectedIndex

            Do Until int_chk = 123
                ' IF THE TRACK JUST PLAYED HAS FINISHED THEN PLAY THE NEXT TRACK
                iend = Date.Now.Hour & Date.Now.Minute & Date.Now.Second
                ' At the end of the list, the loop wraps to index 0 only when repeat all is
                ' checked; otherwise the form is shown and playback stops.
                If SelectedIndex = playlist.Items.Count Then
                    If repeatall.Checked Then
                    Else
                        Me.Visible() = True
                        Exit Sub
                    End If
                    SelectedIndex = 0
                End If

                playlist.ClearSelected()
                playlist.SelectedIndex = SelectedIndex
                item = playlist.SelectedItem
                If Mid(item, 8, 1) = "." Then
                    item = Mid(item, 6, 2)
                Else
                    item = Mid(item, 9, 2)
                End If
                ' CInt("01") gives 1. Text that is not a number raises an error, which goes to
                ' done.
                track = CInt(item)
                ' With the letter e and track 1, this gives "C:\App\playcdtrack.bat" e 1 for a
                ' startup folder of C:\App.
                par = """" & appdir & "\playcdtrack.bat"" " & driveletter.Text & " " & track
                Shell(par, AppWinStyle.NormalFocus, True)

                ' The script leaves chk in the startup folder to ask for the next track; without
                ' it, the loop ends after this track.
                If Dir(appdir & "\chk") <> "" Then
                    int_chk = 0
                Else
                    int_chk = 123
                End If
                ' if repeat one is checked keep in the same track
                If Not repeatone.Checked Then
                    SelectedIndex = SelectedIndex + 1
                End If

                istart = Date.Now.Hour & Date.Now.Minute & Date.Now.Second
                ' Stops when the two concatenated time values differ by at most 1. A script that
                ' returns within the same second gives 0 and ends playback.
                If istart - iend <= 1 Then
                    Me.Visible() = True
                    Exit Sub
                End If
            Loop
            Me.Visible() = True
            'NON CDA FILES
        Else
            int_chk = 0
            SelectedIndex = playlist.SelectedIndex

            Do Until int_chk = 123
                ' IF THE TRACK JUST PLAYED HAS FINISHED THEN PLAY THE NEXT TRACK
                iend = Date.Now.Hour & Date.Now.Minute & Date.Now.Second
                If SelectedIndex = playlist.Items.Count Then
                    If repeatall.Checked Then
                    Else
                        Me.Visible() = True
                        Exit Sub
                    End If
                    SelectedIndex = 0
                End If

                playlist.ClearSelected()
                playlist.SelectedIndex = SelectedIndex
                item = playlist.SelectedItem

                par = """" & appdir & "\pureplayer.bat"" """ & item & """"
                ' An entry that does not exist on disk ends playback before its command line is
                ' run.
                If Not File.Exists(item) Then
                    Me.Visible() = True
                    Exit Sub
                End If
                Shell(par, AppWinStyle.NormalFocus, True)

                If Dir(appdir & "\chk") <> "" Then
                    int_chk = 0
                Else
                    int_chk = 123
                End If
                ' if repeat one is checked keep in the same track
                If Not repeatone.Checked Then
                    SelectedIndex = SelectedIndex + 1
                End If
                istart = Date.Now.Hour & Date.Now.Minute & Date.Now.Second
                ' Counts up for a script that returned in the same second, or whose value is one
                ' more, and counts down otherwise. Thirty net quick returns take the counter from
                ' 5000 to 5030 and end playback.
                If istart = iend Or istart = iend + 1 Then
                    i_playwait = i_playwait + 1
                Else
                    i_playwait = i_playwait - 1
                End If
                If i_playwait = 5030 Then
                    Me.Visible() = True
                    Exit Sub
                End If
            Loop


        End If


done:
        ' Reached on an error in the CD branch and on normal completion, so the form is always
        ' shown again from here.
        Me.Visible() = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Takes the same path as double-clicking an entry: exactly one entry must be selected.
        play()
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        ' Ends every script and helper tool by name through TASKKILL.
        Stopplay()
    End Sub


End Class
