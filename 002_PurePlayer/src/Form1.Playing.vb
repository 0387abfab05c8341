' Plays the playlist one entry at a time by launching a batch script for each entry:
' pureplayer.bat for files, or playcdtrack.bat for audio CD tracks. After launching, play polls
' checkrunning until the player has finished, then picks the next entry according to the repeat
' and shuffle boxes; cue sheets are first split by cuesplit. The shared flag b must stay True for
' playback to go on, and play leaves as soon as it finds b False. Other handlers step through the
' list, watch for discs to set the drive letter, convert entries to WAV and clean up temporary
' files on close.
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Threading.Thread


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The WM_DEVICECHANGE window message and its DBT_DEVICEARRIVAL and DBT_DEVICEREMOVECOMPLETE
    ''' wParam codes, which WndProc uses to notice a disc arriving or leaving.
    ''' </summary>
    Const WM_DEVICECHANGE As Integer = &H219
    Const DBT_DEVICEARRIVAL As Integer = &H8000
    Const DBT_DEVICEREMOVECOMPLETE As Integer = &H8004

    ''' <summary>
    ''' Plays from the single selected entry on, one entry per loop pass. It stops at the end of the
    ''' list when repeat-all is off, when b is found False, or after too many quick passes.
    ''' </summary>
    Private Sub play()


        Dim folder As String
        Dim checkSs, checkEs As DateTime
        Dim checkSstring As String
        Dim waitsum As Integer
        Dim checkEstring As String
        Dim checksum As Integer
        Dim lastsum As Integer
        Dim endsum As Integer
        Dim randomizer As New Random
        Dim interval As Integer = 5000
        Dim reap As Integer
        Dim tempdir As DirectoryInfo
        Dim didrepeat As Boolean
        Dim sellist As Integer
        Dim fullname As String
        Dim info As System.IO.FileInfo
        Dim ext As String
        Dim shortname As String
        Dim command As String
        Dim pl As Integer
        Dim lop As Integer
        Dim track As Integer
        Dim b1 As Boolean


        ' Exactly one entry must be selected, because the start position is read from
        ' SelectedIndex and SelectedItem.
        If playlist.SelectedItems.Count <> 1 Then
            MsgBox("Please select one file to play")
            output.Text = ""
            Exit Sub
        End If


        Stopplay()
        playlist.Refresh()
        reap = 0
        bdtrack = "123"
        folder = Application.StartupPath
        fullname = playlist.SelectedItem
        ' If the selected file is missing, the selection moves to the next entry, or to the first
        ' entry when at the last one. fullname keeps the missing path for the info lookup below.
        If File.Exists(fullname) = False Then
            If playlist.SelectedIndex < playlist.Items.Count - 1 Then
                playlist.SelectedIndex = playlist.SelectedIndex + 1
            Else
                playlist.SelectedIndex = 0
            End If
        End If

        info = My.Computer.FileSystem.GetFileInfo(fullname)
        ext = info.Extension
        shortname = info.Name

        Application.DoEvents()
        output.Focus()
        mouse_event(&H4, 0, 0, 0, 0)

        reap = 0
        sellist = playlist.SelectedIndex
        output.Refresh()
        ' b is saved and restored around this second Stopplay call, so its value survives the
        ' call.
        b1 = b
        Stopplay()
        b = b1
        output.Text = "Processing..."
        Me.Text = shortname
        output.Refresh()


        ' reap is set to 0 and never changed here, so the loop ends only through Exit Sub or the
        ' error jump to out.
        While reap <> 123


            Me.Text = shortname
            playlist.Refresh()

            ' The entry that plays next is selected and its extension read, so that a cue sheet
            ' reached after another entry is split too.
            If sellist < playlist.Items.Count Then
                playlist.ClearSelected()
                playlist.SelectedIndex = sellist
                ext = My.Computer.FileSystem.GetFileInfo(playlist.SelectedItem).Extension
            End If

            ' The eight spellings cover every letter case of "cue".
            If ext = ".cue" Or ext = ".Cue" Or ext = ".cUe" Or ext = ".cuE" Or ext = ".CUe" Or ext = ".CuE" Or ext = ".cUE" Or ext = ".CUE" Then

                ' Repeat-all is turned off while cuesplit runs and restored afterwards. If
                ' cuesplit leaves b False, playback ends here.
                didrepeat = repeatall.Checked
                repeatall.Checked = False
                pl = playlist.SelectedIndex
                cuesplit()

                If b = False Then
                    repeatall.Checked = didrepeat
                    Stopplay()
                    Exit Sub
                End If

                playlist.ClearSelected()
                ' When the tempcue folder exists the selection stays on the cue entry, otherwise
                ' it moves to the entry after it, and playing goes on from there.
                tempdir = New DirectoryInfo(folder & "\tempcue")
                If tempdir.Exists Then
                    playlist.SelectedIndex = pl
                Else
                    playlist.SelectedIndex = pl + 1
                    sellist = pl + 1
                End If
                playlist.Refresh()
                repeatall.Checked = didrepeat
            End If

            output.Text = "Processing..."
            Me.Text = shortname
            output.Refresh()

            ' Builds a time stamp by joining day of year, hour, minute and second as text. For
            ' example, day 45 at 13:05:09 gives "451359", which becomes 451359. The largest stamp,
            ' 366235959, fits in an Integer. checksum marks the start of the pass for the interval
            ' rule at out3.
            checkSs = DateTime.Now
            checkSstring = checkSs.DayOfYear
            checkSstring = checkSstring & DateTime.Now.Hour
            checkSstring = checkSstring & DateTime.Now.Minute
            checkSstring = checkSstring & DateTime.Now.Second
            checksum = checkSstring

            ' Past the end of the list, playback wraps to the first entry when repeat-all is on
            ' and stops otherwise.
            If sellist >= playlist.Items.Count Then
                If repeatall.Checked Then
                    sellist = 0
                Else
                    Stopplay()
                    Exit Sub

                End If
            End If

            'Select item
            playlist.ClearSelected()
            playlist.SelectedIndex = sellist

            'Get file and properties
            fullname = playlist.SelectedItem
            ' When the entry's file is gone and it is not the last entry, the next entry takes its
            ' place for this pass. At the last entry only the selection returns to the first
            ' entry.
            If Not File.Exists(fullname) Then
                If playlist.SelectedIndex < playlist.Items.Count - 1 Then
                    ' The entry after a missing one plays in its place.
                    sellist = playlist.SelectedIndex + 1
                    playlist.ClearSelected()
                    playlist.SelectedIndex = sellist
                    fullname = playlist.SelectedItem
                Else
                    playlist.SelectedIndex = 0

                End If
            End If

            info = My.Computer.FileSystem.GetFileInfo(fullname)
            ext = info.Extension


            ' Only the exact lowercase extension ".cda" takes the CD path. Every other entry goes
            ' through check_track and pureplayer.bat.
            If ext = ".cda" Then

                ' From here on, any runtime error jumps to out, which shows the error in the status
                ' text and leaves play.
                On Error GoTo out

                If driveletter.Text = "" Then
                    output.Text = "Please enter the desired CD Drive Letter"
                    GoTo out2
                End If

                ' A disc counts as present when Track01.cda can be found on the chosen drive.
                If Dir(driveletter.Text & ":\Track01.cda") = "" Then
                    output.Text = "Please insert an Audio CD on drive " & driveletter.Text
                    GoTo out2
                End If


                fullname = playlist.SelectedItem
                ' For "d:\Track05.cda" the "." is at position 11, so Mid(9, 2) gives "05" and
                ' track becomes 5. Otherwise the two characters from position 12 are used.
                If Mid(fullname, 11, 1) = "." Then
                    fullname = Mid(fullname, 9, 2)
                Else
                    fullname = Mid(fullname, 12, 2)
                End If
                track = fullname
                ' The wasapi field carries the checkbox state to the script as 1 or 0 in the last
                ' argument.
                If usewasapi.Checked Then
                    wasapi = 1
                Else
                    wasapi = 0
                End If
                command = Chr(34) & folder & "\playcdtrack.bat" & Chr(34) & " " & driveletter.Text & " " & track & " " & wasapi
            Else

                bdtrack = "123"
                ' A check_track result of 1 copies the file over folder\bd plus its extension and
                ' plays that copy, with bdtrack holding its path; otherwise bdtrack stays "123". A
                ' result of 2 skips the entry and jumps to out3, past out2, so sellist advances
                ' only once.
                If check_track(-1) = 1 Then
                    If File.Exists(fullname) Then
                        File.Copy(fullname, folder & "\bd" & ext, True)
                        fullname = folder & "\bd" & ext
                        bdtrack = fullname
                    End If

                    output.Refresh()

                ElseIf check_track(-1) = 2 Then
                    output.Text = "Bad filetype..."
                    output.Refresh()
                    sellist = sellist + 1
                    GoTo out3
                End If


                If usewasapi.Checked Then
                    wasapi = 1
                Else
                    wasapi = 0
                End If

                ' The paths are wrapped in quote marks so a path with spaces stays one script
                ' argument.
                command = Chr(34) & folder & "\pureplayer.bat" & Chr(34) & " " & Chr(34) & fullname & Chr(34) & " " & wasapi

                ' If Dir finds no match for the path, play returns with this status and no script
                ' is launched.
                If Dir(fullname) = "" Then
                    output.Text = "No dir found"
                    Exit Sub
                End If
            End If


            Application.DoEvents()
            mouse_event(&H4, 0, 0, 0, 0)

            ' showcmd decides whether the script window is hidden or shown without taking focus.
            If showcmd.Checked = False Then
                Shell(command, AppWinStyle.Hide)

            Else
                Shell(command, AppWinStyle.NormalNoFocus)
            End If

            ' b is set True only after the launch, so a stop that clears b during the wait below
            ' ends playback.
            Sleep(200)
            b = True
            lop = 0

' Waits for the player to finish. A finish less than 3 stamp units after lastsum sends control
' back here to wait again. lastsum is refreshed only while lop is under 5, so later stamps keep
' growing and the check eventually passes.
checklop:

            If lop < 5 Then
                checkSs = DateTime.Now
                checkSstring = checkSs.DayOfYear
                checkSstring = checkSstring & DateTime.Now.Hour
                checkSstring = checkSstring & DateTime.Now.Minute
                checkSstring = checkSstring & DateTime.Now.Second
                lastsum = checkSstring
            End If


            ' Polls every 200 ms. DoEvents keeps the form responsive so its buttons can clear b.
            While (b = True And checkrunning() = True)
                Application.DoEvents()
                Sleep(200)
            End While


            ' Playback ends when b was cleared, sellist is beyond the item count, or the list is
            ' empty.
            If b = False Or (playlist.Items.Count < sellist) Or (playlist.Items.Count = 0 And sellist = 0) Then
                Stopplay()
                Exit Sub
            End If


            checkSs = DateTime.Now
            checkSstring = checkSs.DayOfYear
            checkSstring = checkSstring & DateTime.Now.Hour
            checkSstring = checkSstring & DateTime.Now.Minute
            checkSstring = checkSstring & DateTime.Now.Second
            waitsum = checkSstring

            If (waitsum - lastsum) < 3 Then
                lop = lop + 1
                GoTo checklop
            End If


            ' The player is checked once more after the time test, and waiting resumes if it is
            ' running again.
            If checkrunning() Then
                GoTo checklop
            End If

out2:
            ' Without repeat-one or shuffle, playback advances to the next entry. Shuffle picks 0
            ' to Count - 1, since Random.Next excludes its upper bound, and it takes precedence
            ' over repeat-one. Repeat-one alone leaves sellist as it is, so the same entry
            ' replays.
            If repeatone.Checked = False And shuffle.Checked = False And playlist.Items.Count > sellist Then
                Stopplay()
                sellist = sellist + 1
            ElseIf shuffle.Checked Then
                sellist = randomizer.Next(0, playlist.Items.Count)
            End If

out3:
            ' endsum is taken at the end of the pass and compared with checksum from its start.
            checkEs = DateTime.Now
            checkEstring = checkEs.DayOfYear
            checkEstring = checkEstring & DateTime.Now.Hour
            checkEstring = checkEstring & DateTime.Now.Minute
            checkEstring = checkEstring & DateTime.Now.Second
            endsum = checkEstring

            ' Interval starts at 5000, goes up by one on a pass under 3 stamp units and down by
            ' one otherwise; playback stops once it reaches 5030, after a net 30 quick passes
            ' (entries that fail at once, as CD entries without a drive letter).
            If endsum - checksum < 3 Then
                interval = interval + 1
            Else
                interval = interval - 1
            End If

            If interval = 5030 Then
                Stopplay()
                Exit Sub
            End If

        End While

out:
        output.Text = Err.Description


        ' This point is reached only through the error jump; the form is made visible before play
        ' returns.
        Me.Visible = True


    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Starts playback from the selected entry.
        play()

    End Sub


    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click

        Stopplay()

    End Sub


    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click

        goup()

    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click

        ' Same action as Button17.
        goup()

    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click

        godown()

    End Sub


    ''' <summary>
    ''' Stops playback and deletes the temp folder and the chk file. It then runs three cleanup
    ''' scripts hidden; Wait set to True makes each one finish before the next starts and before the
    ''' form closes.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim folder As String
        Dim cmdline As String

        Stopplay()
        folder = Application.StartupPath


        'Delete Temp
        cmdline = folder & "\temp"
        If IO.Directory.Exists(cmdline) Then IO.Directory.Delete(cmdline, True)

        'Delete Temp check file
        cmdline = folder & "\chk"
        If IO.File.Exists(cmdline) Then IO.File.Delete(cmdline)

        'Delete backup if it exists
        cmdline = Chr(34) & folder & "\delbd.bat" & Chr(34)
        Shell(cmdline, AppWinStyle.Hide, True)

        'Delete Temp wav files if they exist
        cmdline = Chr(34) & folder & "\deltempwav.bat" & Chr(34)
        Shell(cmdline, AppWinStyle.Hide, True)

        'Delete Temp cue files if they exist
        cmdline = Chr(34) & folder & "\deltempcue.bat" & Chr(34)
        Shell(cmdline, AppWinStyle.Hide, True)

    End Sub


    ''' <summary>
    ''' Plays the previous entry. At the first entry the selection stays put, so the first entry
    ''' plays again.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        Dim pl As Integer

        If playlist.SelectedIndex > 0 Then
            pl = playlist.SelectedIndex
            playlist.ClearSelected()
            playlist.SelectedIndex = pl - 1


        End If

        play()


    End Sub


    ''' <summary>
    ''' Plays the next entry, or a random one with shuffle on. At the last entry without shuffle the
    ''' selection stays, so that entry replays.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        Dim randomizer As New Random
        Dim pl As Integer

        Stopplay()
        If shuffle.Checked = False And playlist.SelectedIndex < playlist.Items.Count - 1 Then
            pl = playlist.SelectedIndex

            playlist.ClearSelected()
            playlist.SelectedIndex = pl + 1

        End If

        If shuffle.Checked Then
            pl = playlist.SelectedIndex

            playlist.ClearSelected()
            pl = randomizer.Next(0, playlist.Items.Count)
            playlist.SelectedIndex = pl
        End If
        play()


    End Sub


    ''' <summary>
    ''' A removal clears the drive letter before rescanning. An arrival shows "CD Ready" and
    ''' rescans; that text stays even if no drive is found.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_DEVICECHANGE Then
            If m.WParam.ToInt32() = DBT_DEVICEREMOVECOMPLETE Then
                cdinfo.Text = "CD Removed"
                driveletter.Text = ""
                detectcd()
            Else
                If m.WParam.ToInt32() = DBT_DEVICEARRIVAL Then
                    cdinfo.Text = "CD Ready"
                    detectcd()
                End If
            End If
        Else
            ' Device-change messages are handled here and are not passed on to the base window
            ' procedure.
            MyBase.WndProc(m)
        End If
    End Sub


    ''' <summary>
    ''' Probes drives d to m for Track01.cda. Each hit overwrites the last one, so with discs in e
    ''' and g, g wins; with no hit, both fields stay as they were.
    ''' </summary>
    Private Sub detectcd()
        Dim letters As String
        Dim fulldetect As String


        letters = "d"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If

        letters = "e"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If

        letters = "f"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If


        letters = "g"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If

        letters = "h"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If


        letters = "i"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If

        letters = "j"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If


        letters = "k"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If

        letters = "l"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If

        letters = "m"
        fulldetect = letters & ":\Track01.cda"
        If File.Exists(fulldetect) Then
            driveletter.Text = letters
            cdinfo.Text = "CD Ready"

        End If

    End Sub


    ''' <summary>
    ''' Converts the selected entries with to_wav and then plays from the lowest selected index. At
    ''' least two entries must be selected and none may be a cue sheet.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim folder As String
        Dim allpath As String
        Dim howmanysel As Integer
        Dim i As Integer
        Dim info As System.IO.FileInfo
        Dim ext As String
        Dim command As String

        folder = Application.StartupPath

        howmanysel = playlist.SelectedItems.Count
        If howmanysel < 2 Then
            MsgBox("Please select at least 2 tracks")
            Exit Sub
        End If

        command = Chr(34) & folder & "\maketempwav.bat" & Chr(34)
        ' maketempwav.bat runs and is waited on before the cue check, so it runs even when the
        ' selection is then rejected.
        Shell(command, AppWinStyle.Hide, True)

        ' Any selected cue sheet aborts the conversion and clears the selection.
        For Each i In playlist.SelectedIndices
            allpath = playlist.Items(i)
            info = My.Computer.FileSystem.GetFileInfo(allpath)
            ext = info.Extension
            If ext = ".cue" Or ext = ".Cue" Or ext = ".cUe" Or ext = ".cuE" Or ext = ".CUe" Or ext = ".CuE" Or ext = ".cUE" Or ext = ".CUE" Then
                MsgBox("Cue files not allowed")
                playlist.ClearSelected()
                Exit Sub

            End If
        Next

        Dim spot As Integer

        spot = playlist.SelectedIndex
        to_wav()
        playlist.ClearSelected()

        playlist.SelectedIndex = spot
        playlist.Refresh()

        Stopplay()
        play()
    End Sub


    ''' <summary>
    ''' Returns the command line that turns the input file into a WAV in folder\tempwav, choosing
    ''' the tool by extension. An empty input returns "".
    ''' </summary>
    Private Function decode(ByVal input As String) As String
        Dim doit As String
        Dim info As System.IO.FileInfo
        Dim ext As String
        Dim shortname As String
        Dim folder As String
        Dim newname As String
        folder = Application.StartupPath


        If input = "" Then
            Return ""
        End If

        Dim allpath As String = input
        info = My.Computer.FileSystem.GetFileInfo(allpath)
        ext = info.Extension
        shortname = info.Name
        ' Replace swaps every occurrence of the extension text in the name, so "song.mp3" becomes
        ' "song.wav".
        newname = Replace(shortname, ext, ".wav")

        ' A WAV is copied straight into tempwav, and the returned command only runs dummy.bat.
        If ext = ".wav" Or ext = ".Wav" Or ext = ".wAv" Or ext = ".waV" Or ext = ".WAv" Or ext = ".wAV" Or ext = ".WaV" Or ext = ".WAV" Then
            System.IO.File.Copy(allpath, folder & "\tempwav\" & newname, True)
            doit = Chr(34) & folder & "\dummy.bat" & Chr(34)

        ElseIf ext = ".cda" Or ext = ".Cda" Or ext = ".cDa" Or ext = ".cdA" Or ext = ".CDa" Or ext = ".cDA" Or ext = ".CdA" Or ext = ".CDA" Then
            Dim track As Integer
            ' "d:\Track05.cda" has "k" at position 8, so Mid(9, 2) gives "05". A bare
            ' "Track05.cda" has "." at position 8, so Mid(6, 2) gives "05".
            If Mid(allpath, 8, 1) = "." Then
                track = Mid(allpath, 6, 2)

            Else
                track = Mid(allpath, 9, 2)

            End If
            ' The drive comes from the driveletter field, so it must be set for the command to
            ' name a drive.
            doit = Chr(34) & folder & "\freaccmd" & Chr(34) & " -e WAVE -o " & Chr(34) & folder & "\tempwav\" & newname & Chr(34) & " -cd " & driveletter.Text & " -track " & track
        ElseIf ext = ".ape" Or ext = ".Ape" Or ext = ".aPe" Or ext = ".apE" Or ext = ".APe" Or ext = ".aPE" Or ext = ".ApE" Or ext = ".APE" Then
            doit = Chr(34) & folder & "\MAC.exe" & Chr(34) & " " & Chr(34) & allpath & Chr(34) & " " & Chr(34) & folder & "\tempwav\" & newname & Chr(34) & " -d"
        ElseIf ext = ".mpc" Or ext = ".Mpc" Or ext = ".mPc" Or ext = ".mpC" Or ext = ".MPc" Or ext = ".mPC" Or ext = ".MpC" Or ext = ".MPC" Then
            doit = Chr(34) & folder & "\mppdec.exe" & Chr(34) & " --silent " & Chr(34) & allpath & Chr(34) & " " & Chr(34) & folder & "\tempwav\" & newname & Chr(34)
        ElseIf ext = ".wma" Or ext = ".Wma" Or ext = ".wMa" Or ext = ".wmA" Or ext = ".WMa" Or ext = ".wMA" Or ext = ".WmA" Or ext = ".WMA" Or ext = ".aac" Or ext = ".Aac" Or ext = ".aAc" Or ext = ".aaC" Or ext = ".AAc" Or ext = ".aAC" Or ext = ".AaC" Or ext = ".AAC" Or ext = ".m4a" Or ext = ".M4a" Or ext = ".m4A" Or ext = ".M4A" Then
            ' The -y option lets ffmpeg overwrite an existing output file.
            doit = Chr(34) & folder & "\ffmpeg.exe" & Chr(34) & " -i " & Chr(34) & allpath & Chr(34) & " -y " & Chr(34) & folder & "\tempwav\" & newname & Chr(34)
        Else
            ' Any other extension is handed to sox.
            doit = Chr(34) & folder & "\sox" & Chr(34) & " " & Chr(34) & allpath & Chr(34) & " " & Chr(34) & folder & "\tempwav\" & newname & Chr(34)

        End If

        Return doit

    End Function


    ''' <summary>
    ''' Converts the selected entries to WAV and then opens the tempwav folder in Explorer.
    ''' </summary>
    Private Sub towav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles towav.Click
        Dim command As String
        Dim tempDir As System.IO.DirectoryInfo
        Dim folder As String

        Dim repeat As Boolean = repeatall.Checked
        repeatall.Checked = False
        b = True
        folder = Application.StartupPath


        to_wav()
        playlist.ClearSelected()
        playlist.Refresh()
        tempDir = New DirectoryInfo(folder & "\tempwav")
        ' Explorer opens only if the folder exists and b is still True after to_wav. b was set
        ' True before the conversion, so a cleared b means the conversion was stopped.
        If tempDir.Exists And b = True Then
            command = "explorer " & Chr(34) & folder & "\tempwav" & Chr(34)
            Shell(command, vbNormalFocus, False)
        End If

        ' Repeat-all is put back as it was before the conversion.
        repeatall.Checked = repeat

    End Sub


End Class
