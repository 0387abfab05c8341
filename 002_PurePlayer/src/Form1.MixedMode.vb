' Two button handlers of the main form fill the playlist box and play what it lists. The CD
' handler runs batch files from the startup folder to rip the disc into a temp folder. It waits
' until enough audio is there, then plays the temp files one at a time through pureplayer.bat.
' After each track it rebuilds the list from the folder, so finished files drop out. The folder
' handler appends every file of a chosen directory, sorted by path, and then calls check_playlist.
Imports System.IO
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 or 0 from the usewasapi box before each track and passed as the last argument to
    ''' pureplayer.bat.
    ''' </summary>
    Dim wasapi As Integer
    Public Declare Sub mouse_event Lib "user32" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer)

    ''' <summary>
    ''' Checks the drive letter and disc, then rips the first track while blocking. It starts
    ''' ripping the rest in the background and plays from the temp folder until the list runs out or
    ''' playback is stopped.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim newpath As String
        Dim dirinfo As DirectoryInfo
        Dim files As FileInfo()
        Dim file As FileInfo
        Dim command, s1 As String
        Dim filesize As Long
        Dim count, count1 As Integer
        Dim b1 As Boolean


            ' Any runtime error jumps to label 60, which shows the error and re-enables the
            ' repeat-one and shuffle boxes before leaving.
            On Error GoTo 60

            If driveletter.Text = "" Then
                MsgBox("Please enter the desired CD Drive Letter")
                Exit Sub
            End If

            ' Like with one bracket class matches exactly one character, so "D:" or "DE" are
            ' rejected.
            If Not (driveletter.Text Like "[A-Za-z]") Then
                MsgBox("Please enter a single CD Drive Letter")
                Exit Sub
            End If

            ' Dir returns an empty string when the file is missing, so a drive without Track01.cda
            ' counts as having no audio CD.
            If Dir(driveletter.Text & ":\Track01.cda") = "" Then
                MsgBox("Please insert an Audio CD on drive " & driveletter.Text)
                Exit Sub
            End If

            Call Stopplay()


            newpath = Application.StartupPath

            command = """" & newpath & "\ripfirsttrack.bat"" " & driveletter.Text
            output.Text = "Ripping..."
            output.Refresh()

            If showcmd.Checked = False Then
                ' Passing True for Wait blocks this handler until the first rip batch ends.
                Shell(command, vbHide, True)
            Else
                Shell(command, vbNormalNoFocus, True)
            End If

            ' The rip entry in the startup folder is taken as the sign that the first rip worked.
            If Dir(newpath & "\rip") = "" Then
                Me.Visible = True
                MsgBox("Error ripping")
                Exit Sub
            End If

            command = """" & newpath & "\ripresttracks.bat"" " & driveletter.Text

            If showcmd.Checked = False Then
                ' Wait is False here, so the remaining tracks keep ripping while playback starts.
                Shell(command, vbHide, False, -1)
            Else
                Shell(command, vbNormalNoFocus, False, -1)
            End If

            filesize = 0
            ' This polls once a second, adding up the temp folder's file sizes in KB until the
            ' total reaches 40000 or the ripping has ended.
            While filesize < 40000 And checkrunning()
                dirinfo = New DirectoryInfo(newpath & "\temp\")
                files = dirinfo.GetFiles()
                filesize = 0
                For Each file In files
                    ' For example, two files of 20,480,000 bytes each add 20000 KB apiece, so the
                    ' total of 40000 ends the wait.
                    filesize = filesize + (file.Length / 1024)
                Next file
                Thread.Sleep(1000)
            End While

            ' play the list
            repeatone.Checked = False
            repeatone.Enabled = False
            shuffle.Checked = False
            shuffle.Enabled = False
            b = True
            output.Text = "Playing..."
            output.Refresh()

            dirinfo = New DirectoryInfo(newpath & "\temp\")
            files = dirinfo.GetFiles()
            ' Sorted by name, the order in which Windows lists them, so track order is kept.
            Array.Sort(files, Function(x, y) String.CompareOrdinal(x.Name, y.Name))
            For Each file In files
                playlist.Items.Add(file.FullName)
            Next

            count1 = 0
            count = 0
            ' count1 is never changed inside the loop, so the loop ends only through an Exit Sub
            ' or a jump to label 60.
            Do Until count1 = 123
                ' b is saved before stopjustplay and put back after, so whatever that call does to
                ' it is undone.
                b1 = b
                Call stopjustplay()
                b = b1
                output.Text = "Processing..."
                output.Refresh()

                ' Past the last entry, repeat-all wraps to index 0; otherwise the boxes are
                ' re-enabled and play stops.
                If count >= playlist.Items.Count Then
                    If repeatall.Checked = True Then
                        count = 0
                    Else
                        repeatone.Enabled = True
                        shuffle.Enabled = True
                        Call Stopplay()
                        Exit Sub
                    End If
                End If

                playlist.ClearSelected()
                playlist.SelectedIndex = count

                s1 = playlist.SelectedItem

                If usewasapi.Checked = True Then
                    wasapi = 1
                Else
                    wasapi = 0
                End If

                ' The paths are quoted so spaces survive, and the last argument is 1 for WASAPI or 0
                ' otherwise.
                command = Chr(34) & newpath & "\pureplayer.bat" & Chr(34) & " " & Chr(34) & s1 & Chr(34) & " " & wasapi
                Application.DoEvents()

                output.Focus()

                ' Flag 4 is the left-button-up event of the Win32 mouse_event call.
                mouse_event(4, 0, 0, 0, 0)

                If showcmd.Checked = False Then
                    Shell(command, vbHide, False)
                Else
                    Shell(command, vbNormalNoFocus, False)
                End If


                ' After a 300 ms head start, the wait loop below checks every 200 ms whether b is
                ' still True and checkrunning still holds.
                Thread.Sleep(300)
                b = True
                While b = True And checkrunning()
                    Application.DoEvents()
                    Thread.Sleep(200)
                End While

                ' Play stops when b was cleared, when the list shrank below the current index, or
                ' when it is empty at index 0.
                If b = False Or playlist.Items.Count < count Or (playlist.Items.Count = 0 And count = 0) Then
                    repeatone.Enabled = True
                    shuffle.Enabled = True
                    Call Stopplay()
                    Exit Sub
                End If

                ' When the file just played is gone from temp, the rebuilt list below is one
                ' entry shorter and the next file takes its index.
                If playlist.Items.Count > count And IO.File.Exists(s1) Then
                    ' For example, at count 2 with the third file still in temp, count becomes 3
                    ' and the next entry plays.
                    count = count + 1
                End If

                ' remove files that have completed
                files = dirinfo.GetFiles()
                Array.Sort(files, Function(x, y) String.CompareOrdinal(x.Name, y.Name))
                playlist.Items.Clear()
                For Each file In files
                    playlist.Items.Add(file.FullName)
                Next


                repeatone.Enabled = True
                shuffle.Enabled = True
                playlist.Refresh()


            Loop

60:
            MsgBox(Err.Description)
            repeatone.Enabled = True
            shuffle.Enabled = True

    End Sub



    ''' <summary>
    ''' Asks for a folder and appends each of its files, by full path, to the playlist.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim folderpicker As FolderBrowserDialog
        Dim dirinfo1 As DirectoryInfo
        Dim files As FileInfo()
        Dim found As FileInfo
        Dim filenames As New ArrayList
        Dim counter As Integer = 0
        Dim obj As Object

        folderpicker = New FolderBrowserDialog
        With folderpicker
            .RootFolder = Environment.SpecialFolder.MyComputer
            .Description = "Select the source directory"
            If .ShowDialog = DialogResult.OK Then
            dirinfo1 = New DirectoryInfo(.SelectedPath)

            ' Place all files in selected directory in an array
                files = dirinfo1.GetFiles()

                ' Add all files in directory to an arraylist
                For Each found In files
                    filenames.Add(found.FullName)
                    counter = counter + 1
                Next

            ' An empty folder leaves the playlist untouched and skips check_playlist.
            If counter = 0 Then Exit Sub

            ' ArrayList.Sort uses the default string comparer, which is culture-aware, unlike the
            ' ordinal sort of the CD handler.
            filenames.Sort()

            ' Move the found files from the arraylist to the listbox
            For Each obj In filenames
                ' Items are added after whatever the playlist already holds, as it is not cleared
                ' first.
                playlist.Items.Add(obj)
            Next

            Call check_playlist()
        End If
        End With

    End Sub


End Class
