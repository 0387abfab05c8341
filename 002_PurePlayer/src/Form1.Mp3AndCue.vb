Imports System.IO
Imports System.Threading
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts the selected playlist entries to MP3 in the tempwav folder, swaps each playlist
    ''' entry for its new MP3, and opens that folder in Explorer when the run was not stopped. The
    ''' repeat-all state is saved here and restored on every way out, including the two early exits.
    ''' </summary>
    Private Sub tomp3_Click(sender As Object, e As EventArgs) Handles tomp3.Click
        Dim mp3name As String
        Dim tempDir As System.IO.DirectoryInfo
        Dim tempdirinfo As System.IO.DirectoryInfo
        Dim fin As System.IO.FileInfo
        Dim fext As String
        Dim initpath As String
        Dim trackno As Integer
        Dim selecttrack As Integer
        Dim f As String
        Dim newfilename As String
        Dim initwav As String

        Dim repeat As Boolean = repeatall.Checked
        repeatall.Checked = False
        b = True

        initwav = Application.StartupPath

        selecttrack = playlist.SelectedItems.Count
        If selecttrack = 0 Then
            MsgBox("Please select at least 1 track")
            repeatall.Checked = repeat
            Exit Sub
        End If

        ' Every selected entry is checked before any work starts, so a single cue sheet anywhere
        ' in the selection cancels the whole run before the tempwav folder is touched.
        For Each trackno In playlist.SelectedIndices
            f = playlist.Items(trackno)
            fin = My.Computer.FileSystem.GetFileInfo(f)
            fext = fin.Extension
            newfilename = fin.Name
            ' The eight comparisons cover each letter-case form of ".cue".
            If fext = ".cue" Or fext = ".Cue" Or fext = ".cUe" Or fext = ".cuE" Or fext = ".CUe" Or fext = ".CuE" Or fext = ".cUE" Or fext = ".CUE" Then
                MsgBox("Cue files not allowed")
                repeatall.Checked = repeat
                Exit Sub
            End If

        Next

        output.Text = "Please Wait..."

        tempdirinfo = New System.IO.DirectoryInfo(initwav & "\tempwav")

        ' maketempwav.bat runs when the folder is missing and inittempwav.bat when it exists. Wait
        ' is True, so the folder is ready before the first track is converted.
        If Not tempdirinfo.Exists Then
            initpath = Chr(34) & initwav & "\maketempwav.bat" & Chr(34)
        Else
            initpath = Chr(34) & initwav & "\inittempwav.bat" & Chr(34)
        End If
        Shell(initpath, AppWinStyle.Hide, True)
        Application.DoEvents()
        Me.output.Focus()
        mouse_event(&H4, 0, 0, 0, 0)


        ' Entries whose files are gone are skipped. An index is still counted here, so the
        ' "Processing track" number matches the entry's place in the list.
        For Each trackno In playlist.SelectedIndices
            f = playlist.Items(trackno)
            If Not File.Exists(f) Then
                Continue For
            Else
                fin = My.Computer.FileSystem.GetFileInfo(f)
                fext = fin.Extension
                newfilename = fin.Name
            End If

            If f Like "*/tempwav/*mp3" Then
                Continue For
            End If

            ' bdtrack is reset for each entry and holds the path of the copy only when check_track
            ' returns 1.
            bdtrack = "123"

            ' A result of 1 converts a copy named bd plus the index and extension, so index 3 of
            ' "song.flac" is read from bd3.flac. check_track runs a second time only when the
            ' first result is not 1, and a result of 2 skips the entry.
            If check_track(trackno) = 1 Then

                If File.Exists(f) Then
                    File.Copy(f, initwav & "\bd" & trackno & fext, True)
                    f = initwav & "\bd" & trackno & fext
                    bdtrack = f
                End If
                output.Refresh()
            ElseIf check_track(trackno) = 2 Then   'unknow filetype
                output.Text = "Bad filetype..."
                output.Refresh()
                Continue For
            End If

            ' The name and extension are read again because f may now be the bd copy, and the MP3
            ' name must come from the file that is actually converted.
            fin = My.Computer.FileSystem.GetFileInfo(f)
            fext = fin.Extension
            newfilename = fin.Name

            ' Replace changes every occurrence of the extension text, so "song.flac" gives
            ' "song.mp3".
            mp3name = Replace(newfilename, fext, ".mp3")

            ' The command depends on the type. MP3 input is copied straight into tempwav and gets
            ' dummy.bat, CD tracks get a freaccmd rip to WAV, and everything else gets an ffmpeg
            ' encode to MP3.
            initpath = recodemp3(f)

            output.Text = "Processing track " & (trackno + 1) & "..."
            Me.output.Refresh()
            Application.DoEvents()
            mouse_event(&H4, 0, 0, 0, 0)

            If Not showcmd.Checked Then
                Shell(initpath, AppWinStyle.Hide, False)
            Else
                Shell(initpath, AppWinStyle.NormalNoFocus, False)
            End If

            ' The 200 ms pause gives the tool time to start before checkrunning is polled.
            ' DoEvents in the loop lets a stop click clear b and end the wait.
            Thread.Sleep(200)
            b = True
            While (b And checkrunning())
                Application.DoEvents()
                Thread.Sleep(200)
            End While
            If Not b Then
                Stopplay()
                Exit For
            End If
            ' A WAV in tempwav can only come from the CD branch of recodemp3. It is passed through
            ' recodemp3 a second time, which takes the ffmpeg branch and makes the MP3, and the
            ' WAV is then deleted.
            If File.Exists(initwav & "\tempwav\" & Replace(newfilename, fext, ".wav")) Then
                initpath = recodemp3(initwav & "\tempwav\" & Replace(newfilename, fext, ".wav"))
                output.Text = "Processing track " & (trackno + 1) & "..."
                Me.output.Refresh()
                Application.DoEvents()
                mouse_event(&H4, 0, 0, 0, 0)

                If Not showcmd.Checked Then
                    Shell(initpath, AppWinStyle.Hide, False)
                Else
                    Shell(initpath, AppWinStyle.NormalNoFocus, False)
                End If

                Thread.Sleep(200)
                b = True
                While (b And checkrunning())
                    Application.DoEvents()
                    Thread.Sleep(200)
                End While
                ' delmy.bat runs with Wait set, so the WAV is gone before the next entry starts.
                initpath = """" & initwav & "\delmy.bat"" """ & initwav & "\tempwav\" & Replace(newfilename, fext, ".wav") & """"
                If Not showcmd.Checked Then
                    Shell(initpath, AppWinStyle.Hide, True)
                Else
                    Shell(initpath, AppWinStyle.NormalNoFocus, True)
                End If
                If Not b Then
                    Stopplay()
                    Exit For
                End If
            End If
            ' The playlist entry is replaced only when the MP3 was really made, so a failed
            ' conversion leaves the source path in the list.
            If File.Exists(initwav & "\tempwav\" & mp3name) Then
                playlist.Items(trackno) = initwav & "\tempwav\" & mp3name
                playlist.SelectedIndex = trackno
            End If

            playlist.Refresh()
        Next
        playlist.ClearSelected()
        playlist.Refresh()

        output.Text = "Done"
        tempDir = New System.IO.DirectoryInfo(initwav & "\tempwav")
        ' Explorer opens only if the folder exists and the last wait was not ended by a stop,
        ' which clears b.
        If tempDir.Exists And b Then
            Shell("explorer """ & initwav & "\tempwav""", AppWinStyle.NormalFocus)
        End If
        repeatall.Checked = repeat
        Stopplay()
    End Sub

    ''' <summary>
    ''' Builds the command line that recodemp3's callers pass to Shell. An empty input gives an
    ''' empty string and touches no files.
    ''' </summary>
    Private Function recodemp3(ByVal input As String) As String
        Dim fin As System.IO.FileInfo
        Dim fext As String
        Dim recodecmd As String
        Dim wavfilename As String
        Dim execpath As String
        Dim infile As String
        Dim trackno As Integer
        Dim newfilename As String


        execpath = Application.StartupPath

        If input = "" Then
            Return ""
        End If

        infile = input

        fin = My.Computer.FileSystem.GetFileInfo(infile)
        fext = fin.Extension
        newfilename = fin.Name

        ' The four comparisons cover each letter-case form of ".mp3". An MP3 needs no encoding, so
        ' the file is copied as it is and the returned dummy.bat only gives the caller's wait loop
        ' something to run.
        If fext = ".mp3" Or fext = ".Mp3" Or fext = ".mP3" Or fext = ".MP3" Then

            wavfilename = Replace(newfilename, fext, ".mp3")
            File.Copy(infile, execpath & "\tempwav\" & wavfilename, True)
            recodecmd = """" & execpath & "\dummy.bat"""

            Return recodecmd

        Else

            ' For "d:\Track01.cda" the 8th character is "k", so characters 9 and 10 are read and
            ' CInt turns "01" into track 1. When the 8th character is ".", characters 6 and 7 are
            ' read instead.
            If fext = ".cda" Or fext = ".Cda" Or fext = ".cDa" Or fext = ".cdA" Or fext = ".CDa" Or fext = ".cDA" Or fext = ".CdA" Or fext = ".CDA" Then
                If Mid(infile, 8, 1) = "." Then
                    trackno = CInt(Mid(infile, 6, 2))
                Else
                    trackno = CInt(Mid(infile, 9, 2))
                End If
                wavfilename = Replace(newfilename, fext, ".wav")
                ' The WAV is named after the .cda entry, so Track01.cda becomes
                ' tempwav\Track01.wav. That is the file tomp3_Click looks for after the rip.
                recodecmd = """" & execpath & "\freaccmd"" " & "-e WAVE " & "-o """ & execpath & "\tempwav\" & wavfilename & """ " & "-cd " & driveletter.Text & " " & "-track " & trackno
            Else
                wavfilename = Replace(newfilename, fext, ".mp3")
                ' The -y flag overwrites an MP3 that is already there, and -ab 256k sets the
                ' bitrate.
                recodecmd = """" & execpath & "\ffmpeg.exe"" -i " & """" & infile & """" & " -y -ab 256k " & """" & execpath & "\tempwav\" & wavfilename & """"
            End If
            Return recodecmd
        End If

    End Function

    ''' <summary>
    ''' Runs cuesplit with repeat-all off and b set, then opens tempcue in Explorer only if the
    ''' split was not stopped.
    ''' </summary>
    Private Sub splitcue_Click(sender As Object, e As EventArgs) Handles splitcue.Click
        Dim tempdirinfo As System.IO.DirectoryInfo
        Dim initwav As String
        Dim repeat As Boolean = repeatall.Checked
        repeatall.Checked = False
        b = True
        initwav = Application.StartupPath

        cuesplit()
        playlist.ClearSelected()
        playlist.Refresh()
        tempdirinfo = New System.IO.DirectoryInfo(initwav & "\tempcue")
        If tempdirinfo.Exists And b Then
            Shell("explorer """ & initwav & "\tempcue""", AppWinStyle.NormalFocus)
        End If
        repeatall.Checked = repeat

    End Sub

    ''' <summary>
    ''' Splits one selected cue sheet in six steps. It converts the audio named in the sheet to
    ''' tempcue\tmp.wav, writes a copy of the sheet as tmp.cue that points at that WAV, runs
    ''' cuesplit.bat, deletes the tmp files, and then puts the resulting tracks into the playlist
    ''' where the cue entry was.
    ''' </summary>
    Private Sub cuesplit()

        Dim tracks() As String
        Dim cuefile As String
        Dim initpath As String
        Dim tempdirinfo As System.IO.DirectoryInfo
        Dim itrackend As Integer
        Dim fin As System.IO.FileInfo
        Dim fext As String
        Dim mydialog As New SaveFileDialog()
        Dim dialog As System.Windows.Forms.FolderBrowserDialog
        Dim counttrack As Integer
        Dim txt As String
        Dim cuestream As System.IO.Stream
        Dim cuefolder As String
        Dim trackitem As Object
        Dim initwav As String
        Dim quotestart As Integer
        Dim spottrack As Integer
        Dim addtrack As Integer
        Dim cueitem As String
        Dim cuecollection As New ArrayList()


        counttrack = 0
        initwav = Application.StartupPath

        itrackend = playlist.SelectedItems.Count

        ' Exactly one entry must be selected, because the sheet's own playlist slot is reused for
        ' the audio file and then for the tracks.
        If itrackend <> 1 Then
            output.Text = "Please select one file"
            Exit Sub
        End If

        cuefile = playlist.SelectedItem
        If Not File.Exists(cuefile) Then
            Exit Sub
        End If

        fin = My.Computer.FileSystem.GetFileInfo(cuefile)
        fext = fin.Extension
        cuefolder = fin.Directory.FullName

        ' A sheet that is already inside tempcue is left alone, so tmp.cue or split output is
        ' never split again.
        If cuefile Like "*[\/]tempcue[\/]*cue" Then
            Exit Sub
        End If
        If Not fext = ".cue" And Not fext = ".Cue" And Not fext = ".cUe" And Not fext = ".cuE" And Not fext = ".CUe" And _
            Not fext = ".CuE" And Not fext = ".cUE" And Not fext = ".CUE" Then

            output.Text = "Not a cue file"
            Exit Sub
        End If

        tempdirinfo = New System.IO.DirectoryInfo(initwav & "\tempcue")

        ' maketempcue.bat runs when the folder is missing and inittempcue.bat when it exists, with
        ' Wait set so the folder is ready before tmp.cue is created.
        If Not tempdirinfo.Exists Then
            initpath = Chr(34) & initwav & "\maketempcue.bat" & Chr(34)
        Else
            initpath = Chr(34) & initwav & "\inittempcue.bat" & Chr(34)
        End If
        Shell(initpath, AppWinStyle.Hide, True)


        output.Text = "Decoding..."
        Application.DoEvents()
        Me.output.Focus()
        mouse_event(&H4, 0, 0, 0, 0)
        b = True

        ' With "*" as the delimiter, a line without "*" comes back as a single field. The parser
        ' trims surrounding white space by default, which lets indented FILE lines match the
        ' patterns below.
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser _
            (cuefile)

            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.SetDelimiters("*")
            ' The dialog is never shown. OpenFile simply opens the path in FileName, so the
            ' rewritten sheet always goes to tempcue\tmp.cue.
            mydialog.InitialDirectory = initwav
            mydialog.Title = "Specify File"
            mydialog.Filter = "Cue files (*.cue)|*.cue"
            mydialog.FilterIndex = 2
            mydialog.RestoreDirectory = True
            mydialog.FileName = initwav & "\tempcue\tmp.cue"
            cuestream = mydialog.OpenFile()
            Using writer As New IO.StreamWriter(cuestream)
                Do While Not MyReader.EndOfData
                    Try
                        tracks = MyReader.ReadFields()
                        For Each txt In tracks
                            ' The sixteen patterns cover each letter-case form of FILE at the
                            ' start of the field.
                            If txt Like "file*" Or txt Like "File*" Or txt Like "fIle*" Or txt Like "fiLe*" Or _
                                txt Like "filE*" Or txt Like "FIle*" Or txt Like "FiLe*" Or txt Like "FilE*" Or _
                                txt Like "fILe*" Or txt Like "fIlE*" Or txt Like "FiLE*" Or txt Like "FILe*" Or _
                                txt Like "fiLE*" Or txt Like "FILE*" Or txt Like "FIlE*" Or txt Like "fILE*" Then
                                ' In FILE "a b.flac" WAVE the quotes are at positions 6 and 15, so
                                ' Substring(6, 8) gives "a b.flac".
                                quotestart = InStr(1, txt, """", CompareMethod.Text)
                                itrackend = InStr(quotestart + 1, txt, """", CompareMethod.Text)
                                ' A name without quotes holds no space: it is the line's second word.
                                If quotestart = 0 Then cueitem = Split(txt, " ")(1) Else cueitem = txt.Substring(quotestart, itrackend - quotestart - 1)
                                spottrack = playlist.SelectedIndex
                                ' The cue entry is temporarily replaced by the audio file from the
                                ' sheet's folder and selected, so to_wav is called with that file
                                ' as the selection. A missing audio file ends the split.
                                playlist.Items(spottrack) = cuefolder & "\" & cueitem
                                playlist.SelectedIndex = spottrack
                                If Not File.Exists(cuefolder & "\" & cueitem) Then
                                    Exit Sub
                                End If


                                to_wav()
                                playlist.SelectedIndex = spottrack
                                playlist.Refresh()

                                If Not b Then
                                    Exit Sub
                                End If


                                ' A WAV that landed in tempwav is moved to tempcue\tmp.wav. The
                                ' lower-case comparison makes the match ignore the case of the
                                ' folder names.
                                If LCase(playlist.SelectedItem) Like "*pureplayer\tempwav\*" Then
                                    File.Move(playlist.SelectedItem, initwav & "\tempcue\tmp.wav")
                                    playlist.Items(spottrack) = initwav & "\tempcue\tmp.wav"
                                    playlist.SelectedIndex = spottrack
                                    playlist.Refresh()
                                End If

                                ' Without tmp.wav the sheet is closed half written and nothing is
                                ' split.
                                If Not File.Exists(initwav & "\tempcue\tmp.wav") Then
                                    writer.Close()
                                    Exit Sub
                                End If
                                ' The FILE line now names tmp.wav. Replace changes every
                                ' occurrence of the old name in the line.
                                writer.WriteLine(Replace(txt, cueitem, "tmp.wav"))
                            ElseIf txt Like "title*" Or txt Like "Title*" Or txt Like "TITLE*" Then
                                ' Only these three case forms of TITLE are cleaned, and all other
                                ' lines are copied unchanged.
                                writer.WriteLine(myreplace(txt))
                            Else
                                writer.WriteLine(txt)
                            End If
                        Next
                    Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                        ' A line that the parser cannot split is kept as it stands.
                        writer.WriteLine(MyReader.ErrorLine)
                    End Try
                Loop
                writer.Close()
            End Using
        End Using
        ' b is checked after the parser and the writer are closed, so a stop during conversion
        ' leaves tmp.cue complete on disk.
        If Not b Then
            Stopplay()
            Exit Sub
        End If

        output.Text = "Splitting..."
        Application.DoEvents()
        Me.output.Focus()
        mouse_event(&H4, 0, 0, 0, 0)

        'we are running this by 200 ms here to give file-system some time
        initpath = Chr(34) & initwav & "\cuesplit.bat" & Chr(34)
        If Not showcmd.Checked Then
            ' The script runs without Wait and is then polled like the players, so the Stop button
            ' still works during the split.
            Shell(initpath, AppWinStyle.Hide, False)
        Else
            Shell(initpath, AppWinStyle.NormalNoFocus, False)
        End If
        Thread.Sleep(200)
        b = True
        While (b And checkrunning())
            Application.DoEvents()
            Thread.Sleep(200)
        End While

        If Not b Then
            Stopplay()
            Exit Sub
        End If
        ' The tmp.* pattern deletes tmp.cue and tmp.wav together, leaving only the split tracks in
        ' tempcue.
        initpath = """" & initwav & "\delmy.bat"" """ & initwav & "\tempcue\tmp.*"""
        If Not showcmd.Checked Then
            Shell(initpath, AppWinStyle.Hide, True)
        Else
            Shell(initpath, AppWinStyle.NormalNoFocus, True)
        End If

        'for future added track(s) in playlist
        dialog = New FolderBrowserDialog()
        ' This dialog is never shown either; its SelectedPath is used only to name the tempcue
        ' folder.
        With dialog
            .Description = "Select the source directory"
            .SelectedPath = initwav & "\tempcue"
            Dim sourceDir1 As New IO.DirectoryInfo(.SelectedPath)
            For Each foundFile As IO.FileInfo In sourceDir1.GetFiles()
                cuecollection.Add(foundFile.FullName)
                counttrack = counttrack + 1
            Next
            ' If the split produced no files, the playlist still holds the audio file in the cue's
            ' place.
            If (counttrack = 0) Then
                Exit Sub
            End If

            cuecollection.Sort()
            addtrack = 0
            spottrack = playlist.SelectedIndex
            ' Files that are already in the playlist are skipped and do not advance addtrack. With
            ' the cue at index 4 and new files a, b and c, a replaces index 4, b is inserted at 5
            ' and c at 6.
            For Each newitem As Object In cuecollection
                For Each trackitem In playlist.Items
                    If trackitem = newitem Then
                        GoTo notoverwrite
                    End If
                Next
                If addtrack = 0 Then
                    playlist.Items(spottrack) = newitem
                Else
                    playlist.Items.Insert(spottrack + addtrack, newitem)
                End If
                addtrack = addtrack + 1
notoverwrite:
            Next
            playlist.Refresh()
            output.Text = "Done"
        End With

    End Sub

    ''' <summary>
    ''' Removes the characters that Windows forbids in file names, plus the braces. The line TITLE
    ''' "AC/DC: Live?" becomes TITLE "ACDC Live", and the quote marks stay.
    ''' </summary>
    Private Function myreplace(ByVal strin As String) As String
        'strip the following chars
        Dim str As String
        str = Replace(strin, "\", "")
        str = Replace(str, "/", "")
        str = Replace(str, ":", "")
        str = Replace(str, "*", "")
        str = Replace(str, "?", "")
        str = Replace(str, "<", "")
        str = Replace(str, ">", "")
        str = Replace(str, "|", "")
        str = Replace(str, "}", "")
        str = Replace(str, "{", "")
        Return str

    End Function

    ''' <summary>
    ''' Adds every file in the chosen folder and all its subfolders. counttrack is passed by
    ''' reference, so it counts files from every level.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim counttrack As Integer
        Dim collection As New ArrayList()
        Dim dialog As FolderBrowserDialog

        counttrack = 0

        dialog = New FolderBrowserDialog()
        With dialog
            .RootFolder = Environment.SpecialFolder.MyComputer
            .Description = "Select the source directory"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                Dim sourceDir As New IO.DirectoryInfo(.SelectedPath)
                For Each foundFile As IO.FileInfo In sourceDir.GetFiles()
                    collection.Add(foundFile.FullName)
                    counttrack = counttrack + 1
                Next

                Dim subdirs() As System.IO.DirectoryInfo = sourceDir.GetDirectories
                If subdirs.Count > 0 Then
                    For Each dirname As IO.DirectoryInfo In subdirs
                        fileadd(dirname, collection, counttrack)
                    Next
                End If

                If (counttrack = 0) Then
                    Exit Sub
                End If

                ' The sort compares full paths as strings, so the files come out ordered by path
                ' rather than by folder level.
                collection.Sort()

                For Each newitem As Object In collection
                    playlist.Items.Add(newitem)
                Next
                check_playlist()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Walks the tree depth first, handling subfolders before the folder's own files. The order
    ''' does not matter because the caller sorts the collection, and k is increased once for each
    ''' file added.
    ''' </summary>
    Private Sub fileadd(ByRef dir As System.IO.DirectoryInfo, ByRef tracks As Collections.ArrayList, ByRef k As Integer)
        Dim subdirs() As System.IO.DirectoryInfo
        Dim files() As System.IO.FileInfo
        subdirs = dir.GetDirectories()
        files = dir.GetFiles()
        If subdirs.Count > 0 Then
            For Each dirname As IO.DirectoryInfo In subdirs
                fileadd(dirname, tracks, k)
            Next
        End If
        For Each foundFile As IO.FileInfo In files
            tracks.Add(foundFile.FullName)
            k = k + 1
        Next
    End Sub


    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click

    End Sub

    Private Sub playlist_SelectedIndexChanged(sender As Object, e As EventArgs) Handles playlist.SelectedIndexChanged

    End Sub

End Class
