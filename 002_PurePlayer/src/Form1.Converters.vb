' Converts the selected playlist tracks to WAV or FLAC by building command lines for tools in the
' application's startup folder and running them through Shell, then polling until they finish.
' Results go into a tempwav folder under the startup path, which a batch file creates or prepares
' before each run. A converted track's playlist entry is replaced with the new file's path. The
' flag b is shared by the wait loops and the handlers: when it is False after a wait, Stopplay is
' called and the rest of the run is skipped. A CD handler also fills the playlist with a drive's
' track files.
Imports System.IO
Imports System.Threading
Imports System.Timers
Imports System.Runtime.InteropServices


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Converters"

    ''' <summary>
    ''' Converts each selected track to WAV in tempwav. If any selected entry is a cue file, nothing
    ''' is converted.
    ''' </summary>
    Private Sub to_wav()

        Dim F As String, d, d2, track As String
        Dim HH As System.IO.FileInfo
        Dim D3 As System.IO.DirectoryInfo
        Dim targetAfter As String
        Dim execpath As String

        execpath = Application.StartupPath

        Dim sctr As Integer, i As Integer
        sctr = playlist.SelectedItems.Count


        If sctr = 0 Then
            MsgBox("Please select at least 1 track")
            Exit Sub
        End If

        ' This first pass only validates, so one cue file anywhere in the selection stops the run
        ' before the temp folder is touched.
        For Each i In playlist.SelectedIndices

            track = playlist.Items(i)
            HH = My.Computer.FileSystem.GetFileInfo(track)

            F = HH.Extension
            d = HH.Name

            If F = ".cue" Or F = ".Cue" Or F = ".cUe" Or F = ".cuE" Or F = ".CUe" _
           Or F = ".CuE" Or F = ".cUE" Or F = ".CUE" Then
                MsgBox("Cue files not allowed")
                Exit Sub
            End If
        Next


        output.Text = "Please Wait..."

        ' The batch file chosen depends on whether tempwav exists yet. It runs with Wait set to
        ' True, so the folder is ready before any decoder starts.
        D3 = New System.IO.DirectoryInfo(execpath & "\tempwav")
        If D3.Exists = False Then
            d2 = Chr(34) & execpath & "\maketempwav.bat" & Chr(34)
        Else
            d2 = Chr(34) & execpath & "\inittempwav.bat" & Chr(34)
        End If
        Shell(d2, AppWinStyle.Hide, True)
        Application.DoEvents()

        output.Focus()
        mouse_event(&H4, 0, 0, 0, 0)

        For Each i In playlist.SelectedIndices

            track = playlist.Items(i)

            ' Entries whose file is gone, such as names of removed media, are skipped silently
            ' rather than stopping the run.
            If System.IO.File.Exists(track) = False Then
                GoTo nextrack
            End If

            HH = My.Computer.FileSystem.GetFileInfo(track)

            F = HH.Extension
            d = HH.Name

            If track Like "*/tempwav/*wav" Then GoTo nextrack


            ' bdtrack is reset for every track. It only takes a real path when check_track returns
            ' 1.
            bdtrack = "123"

            ' For result 1 the source is first copied to the startup folder as bd plus the index
            ' plus the extension. For example, index 3 with ".mp3" gives bd3.mp3, and the copy
            ' becomes what is decoded. check_track is evaluated again in the ElseIf. Result 2
            ' skips the track.
            If check_track(i) = 1 Then
                If File.Exists(track) Then
                    File.Copy(track, execpath & "\bd" & i & F, True)
                    track = execpath & "\bd" & i & F

                    bdtrack = track
                End If

                output.Refresh()

            ElseIf check_track(i) = 2 Then
                output.Text = "Bad filetype..."
                output.Refresh()
                GoTo nextrack
            End If

            HH = My.Computer.FileSystem.GetFileInfo(track)

            F = HH.Extension
            d = HH.Name
            ' The output name swaps the extension. For example, "song.mp3" gives "song.wav", which
            ' is the file looked for in tempwav afterwards.
            targetAfter = Replace(d, F, ".wav")

            d2 = decode(track)

            output.Text = "Decoding track " & (i + 1) & "..."
            output.Refresh()
            Application.DoEvents()

            output.Focus()
            mouse_event(&H4, 0, 0, 0, 0)

            b = True
            If showcmd.Checked = False Then
                ' Shell does not wait here. The pause and the loop below poll checkrunning every
                ' 200 ms while pumping messages, so the window stays responsive and b can change
                ' during the wait.
                Shell(d2, AppWinStyle.Hide, False)
            Else
                Shell(d2, AppWinStyle.NormalNoFocus, False)
            End If
            Thread.Sleep(200)

            While b And checkrunning()
                Application.DoEvents()
                Thread.Sleep(200)
            End While

            ' b being False after the wait means the run was stopped. Playback is stopped and the
            ' remaining tracks are skipped.
            If b = False Then
                Call Stopplay()
                GoTo quitting
            End If

            ' The entry is replaced only if the expected output exists. For example, C:\m\song.mp3
            ' becomes <startup>\tempwav\song.wav. A failed decode leaves the original entry.
            If System.IO.File.Exists(execpath & "\tempwav\" & targetAfter) Then
                playlist.Items(i) = execpath & "\tempwav\" & targetAfter
                playlist.SelectedIndex = i
            End If

            playlist.Refresh()


nextrack:

        Next


quitting:

        ' b is kept across the Stopplay call, so the value it had when the loop ended survives the
        ' call.
        Dim cont As Boolean
        cont = b

        Call Stopplay()

        b = cont

        output.Text = "Done"

    End Sub


    ''' <summary>
    ''' Assigns SelectedIndex once per item, so every item ends up selected only when the list
    ''' allows multiple selection.
    ''' </summary>
    Private Sub selectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectall.Click
        For i = 0 To playlist.Items.Count - 1
            playlist.SelectedIndex = i

        Next

        playlist.Refresh()
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Any error ends the handler with its message.
        On Error GoTo quitting1

        Dim ddrive As String

        ' Dir returns an empty string when no match is found, so a missing Track01.cda is taken as
        ' "no audio CD in this drive".
        If driveletter.Text = "" Then
            MsgBox("Please enter the desired CD Drive Letter")
            Exit Sub
        End If

        If Dir(driveletter.Text & ":\" & "Track01.cda") = "" Then
            MsgBox("Please insert an Audio CD on drive " & driveletter.Text)
            Exit Sub
        End If

        ' Sorted by name, the order in which Windows lists them, so track order is kept.
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(driveletter.Text & ":").OrderBy(Function(x) x, StringComparer.Ordinal)
            ' The entry is the drive letter, ":\" and the track's file name, as "D:\Track01.cda".
            ddrive = driveletter.Text & ":\" & Path.GetFileName(foundFile)
            playlist.Items.Add(ddrive)
        Next

quitting1:
        If Err.Number <> 0 Then MsgBox(Err.Description)

    End Sub


    ''' <summary>
    ''' Converts each selected track to FLAC in tempwav. If the first step leaves a WAV there, for
    ''' example a ripped CD track, that WAV is encoded to FLAC and then deleted. When the run was
    ''' not stopped, the folder is opened in Explorer at the end.
    ''' </summary>
    Private Sub toflac_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toflac.Click

        Dim F As String, d, d2, track3 As String

        Dim d3 As String
        Dim HH3 As System.IO.FileInfo
        Dim D1 As System.IO.DirectoryInfo
        Dim tempDir As System.IO.DirectoryInfo
        Dim targetAfter As String
        Dim execpath As String

        ' Repeat is turned off for the run, and put back as it was at the end.
        Dim repeat As Boolean = repeatall.Checked
        repeatall.Checked = False

        b = True

        execpath = Application.StartupPath

        Dim sctr As Integer, i As Integer
        sctr = playlist.SelectedItems.Count


        If sctr = 0 Then
            MsgBox("Please select at least 1 track")
            repeatall.Checked = repeat
            Exit Sub
        End If

        For Each i In playlist.SelectedIndices

            track3 = playlist.Items(i)
            HH3 = My.Computer.FileSystem.GetFileInfo(track3)

            F = HH3.Extension
            d3 = HH3.Name

            If F = ".cue" Or F = ".Cue" Or F = ".cUe" Or F = ".cuE" Or F = ".CUe" _
           Or F = ".CuE" Or F = ".cUE" Or F = ".CUE" Then
                MsgBox("Cue files not allowed")
                repeatall.Checked = repeat
                Exit Sub
            End If
        Next

        output.Text = "Please Wait..."

        D1 = New System.IO.DirectoryInfo(execpath & "\tempwav")
        If D1.Exists = False Then
            d = Chr(34) & execpath & "\maketempwav.bat" & Chr(34)
        Else
            d = Chr(34) & execpath & "\inittempwav.bat" & Chr(34)
        End If
        Shell(d, AppWinStyle.Hide, True)
        Application.DoEvents()

        output.Focus()
        mouse_event(&H4, 0, 0, 0, 0)

        For Each i In playlist.SelectedIndices

            track3 = playlist.Items(i)

            If System.IO.File.Exists(track3) = False Then
                GoTo nextrack
            End If

            HH3 = My.Computer.FileSystem.GetFileInfo(track3)

            F = HH3.Extension
            d3 = HH3.Name

            ' Entries already matching a FLAC path in tempwav are skipped.
            If track3 Like "*/tempwav/*flac" Then GoTo nextrack


            bdtrack = "123"

            If check_track(i) = 1 Then
                If File.Exists(track3) Then
                    File.Copy(track3, execpath & "\bd" & i & F, True)
                    track3 = execpath & "\bd" & i & F

                    bdtrack = track3
                End If

                output.Refresh()

            ElseIf check_track(i) = 2 Then
                output.Text = "Bad filetype..."
                output.Refresh()
                GoTo nextrack
            End If

            HH3 = My.Computer.FileSystem.GetFileInfo(track3)

            F = HH3.Extension
            d3 = HH3.Name
            targetAfter = Replace(d3, F, ".flac")

            ' recodeflac returns the command for this source. For a FLAC source it has already
            ' copied the file into tempwav.
            d2 = recodeflac(track3)

            output.Text = "Processing track " & (i + 1) & "..."
            output.Refresh()
            Application.DoEvents()
            mouse_event(&H4, 0, 0, 0, 0)

            If showcmd.Checked = False Then
                Shell(d2, AppWinStyle.Hide, False)
            Else
                Shell(d2, AppWinStyle.NormalNoFocus, False)
            End If

            Thread.Sleep(200)


            ' b is set True again before each wait, so only a change made during this wait counts
            ' as a stop.
            b = True

            While b And checkrunning()
                Application.DoEvents()
                Thread.Sleep(200)
            End While

            If b = False Then
                Call Stopplay()
                GoTo quitting
            End If



            ' A WAV with the track's base name in tempwav is taken as an intermediate file. For
            ' example, D:\Track03.cda is ripped to Track03.wav, and the second call encodes it to
            ' Track03.flac.
            If System.IO.File.Exists(execpath & "\tempwav\" & Replace(d3, F, ".wav")) Then

                d2 = recodeflac(execpath & "\tempwav\" & Replace(d3, F, ".wav"))

                output.Text = "Processing track " & (i + 1) & "..."
                output.Refresh()
                Application.DoEvents()

                mouse_event(&H4, 0, 0, 0, 0)

                If showcmd.Checked = False Then
                    Shell(d2, AppWinStyle.Hide, False)
                Else
                    Shell(d2, AppWinStyle.NormalNoFocus, False)
                End If

                Thread.Sleep(200)

                b = True

                While b And checkrunning()
                    Application.DoEvents()
                    Thread.Sleep(200)
                End While

                ' Both the batch path and the WAV path are quoted, so names with spaces reach
                ' delmy.bat as single arguments.
                d2 = """" & execpath & "\delmy.bat""" & " " & """" & execpath & "\tempwav\" & Replace(d3, F, ".wav") & """"

                If showcmd.Checked = False Then
                    ' This call waits, so the WAV is deleted before the stop check and before the
                    ' next track starts.
                    Shell(d2, AppWinStyle.Hide, True)
                Else
                    Shell(d2, AppWinStyle.NormalNoFocus, True)
                End If

                If b = False Then
                    Call Stopplay()
                    GoTo quitting
                End If


            End If

            If System.IO.File.Exists(execpath & "\tempwav\" & targetAfter) Then
                playlist.Items(i) = execpath & "\tempwav\" & targetAfter
                playlist.SelectedIndex = i

            End If

            playlist.Refresh()

nextrack:

        Next

quitting:

        ' Runs both at normal completion and on a stop. Explorer opens only if b is still True.
        playlist.ClearSelected()
        playlist.Refresh()

        output.Text = "Done"

        tempDir = New System.IO.DirectoryInfo(execpath & "\tempwav")
        If tempDir.Exists = True And b = True Then
            Shell("explorer" & " " & Chr(34) & execpath & "\tempwav" & Chr(34), AppWinStyle.NormalFocus, False)
        End If
        Call Stopplay()

        repeatall.Checked = repeat

    End Sub


    ''' <summary>
    ''' Returns a command line that writes the input's converted form into tempwav. It returns an
    ''' empty string for an empty input. Only the listed spellings of each extension match, and any
    ''' other extension falls through to the sox branch.
    ''' </summary>
    Private Function recodeflac(ByVal input As String) As String
        Dim a As String
        Dim FSO0 As System.IO.FileInfo
        Dim c, c1 As String
        Dim execpath As String

        execpath = Application.StartupPath

        If input = "" Then
            recodeflac = ""
            Exit Function
        End If

        c = input
        FSO0 = My.Computer.FileSystem.GetFileInfo(c)

        Dim d0, d1 As String
        d0 = FSO0.Extension
        c1 = FSO0.Name

        If d0 = ".flac" Or d0 = ".Flac" Or d0 = ".fLac" Or d0 = ".flAc" Or _
            d0 = ".flaC" Or d0 = ".FLac" Or d0 = ".FlAc" Or d0 = ".FlaC" Or _
            d0 = ".fLAc" Or d0 = ".fLaC" Or d0 = ".flAC" Or d0 = ".FLAc" Or _
            d0 = ".FlAC" Or d0 = ".fLAC" Or d0 = ".FLAC" Then

            ' try to copy
            d1 = Replace(c1, d0, ".flac")
            ' FLAC input needs no conversion. It is copied straight into tempwav, and dummy.bat is
            ' returned so the caller still has a command to run and wait on.
            System.IO.File.Copy(c, execpath & "\tempwav\" & d1, True)
            a = Chr(34) & execpath & "\dummy.bat" & Chr(34)

        ElseIf d0 = ".cda" Or d0 = ".Cda" Or d0 = ".cDa" Or d0 = ".cdA" Or _
               d0 = ".CDa" Or d0 = ".cDA" Or d0 = ".CdA" Or d0 = ".CDA" Then

            Dim track As Integer

            ' The track number is read from fixed positions in the path. For "D:\Track07.cda" the
            ' 8th character is "k", so Mid(c, 9, 2) gives "07", which converts to 7. A bare
            ' "Track07.cda" has "." at position 8 and uses Mid(c, 6, 2).
            If Mid(c, 8, 1) = "." Then
                track = Mid(c, 6, 2)
            Else
                track = Mid(c, 9, 2)
            End If

            d1 = Replace(c1, d0, ".wav")

            ' freaccmd rips straight from the drive named in driveletter, not from the .cda path.
            ' Its output is a WAV, which is why toflac_Click makes a second pass for CD tracks.
            a = Chr(34) & execpath & "\freaccmd" & Chr(34) & " " & "-e WAVE -o " & Chr(34) & execpath & "\tempwav\" & d1 & Chr(34) _
                & " " & "-cd " & driveletter.Text & " " & "-track " & track
        ElseIf d0 = ".ape" Or d0 = ".Ape" Or d0 = ".aPe" Or d0 = ".apE" Or _
               d0 = ".APe" Or d0 = ".aPE" Or d0 = ".ApE" Or d0 = ".APE" Then

            d1 = Replace(c1, d0, ".flac")

            ' The -y option lets ffmpeg overwrite an existing file of the same name in tempwav
            ' without prompting.
            a = Chr(34) & execpath & "\ffmpeg.exe" & Chr(34) & " " & "-i " & Chr(34) & c & Chr(34) & _
            " " & "-y" & " " & Chr(34) & execpath & "\tempwav\" & d1 & Chr(34)

        ElseIf d0 = ".mpc" Or d0 = ".Mpc" Or d0 = ".mPc" Or d0 = ".mpC" Or _
               d0 = ".MPc" Or d0 = ".mPC" Or d0 = ".MpC" Or d0 = ".MPC" Then

            d1 = Replace(c1, d0, ".flac")

            a = Chr(34) & execpath & "\mppdec.exe" & Chr(34) & " " & "--silent" & " " & Chr(34) & c & Chr(34) & " " _
                & Chr(34) & execpath & "\tempwav\" & d1 & Chr(34)

        ElseIf d0 = ".wma" Or d0 = ".Wma" Or d0 = ".wMa" Or d0 = ".wmA" Or _
               d0 = ".WMa" Or d0 = ".wMA" Or d0 = ".WmA" Or d0 = ".WMA" Or _
               d0 = ".aac" Or d0 = ".Aac" Or d0 = ".aAc" Or d0 = ".aaC" Or _
               d0 = ".AAc" Or d0 = ".aAC" Or d0 = ".AaC" Or d0 = ".AAC" Or _
               d0 = ".m4a" Or d0 = ".M4a" Or d0 = ".m4A" Or d0 = ".M4A" Then

            d1 = Replace(c1, d0, ".flac")

            a = Chr(34) & execpath & "\ffmpeg.exe" & Chr(34) & " " & "-i " & Chr(34) & c _
                & Chr(34) & " " & "-y" & " " & Chr(34) & execpath & "\tempwav\" & d1 & Chr(34)
        Else
            d1 = Replace(c1, d0, ".flac")
            ' Every extension not matched above, including .wav, goes to sox with a .flac target.
            ' This is the branch the second pass in toflac_Click takes for the intermediate WAV.
            a = Chr(34) & execpath & "\" & "sox" & Chr(34) & " " & Chr(34) & c & Chr(34) _
                & " " & Chr(34) & execpath & "\tempwav\" & d1 & Chr(34)
        End If

        recodeflac = a

    End Function


#End Region


End Class
