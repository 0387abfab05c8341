' Builds the player window and fills its playlist from three sources: command-line arguments at
' start, files dropped on the list, and .pur playlist files. Load resets every option control,
' calls detectcd, runs three batch files and only then calls playarg, so arguments land in an
' emptied list. Arguments and dropped files are sorted, appended and passed through
' check_playlist, while .pur entries are appended in file order. Because KeyPreview is on, key
' presses go to Form1_KeyDown, which routes them to the same handlers the buttons use.
Imports System.Collections
Imports System.IO
Imports System.Reflection
Imports System.Diagnostics.Process
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents driveletter As System.Windows.Forms.TextBox
    Friend WithEvents playlist As System.Windows.Forms.ListBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents repeatall As System.Windows.Forms.CheckBox
    Friend WithEvents repeatone As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents output As System.Windows.Forms.Label
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents cdinfo As System.Windows.Forms.Label
    Friend WithEvents showcmd As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents towav As System.Windows.Forms.Button
    Friend WithEvents selectall As System.Windows.Forms.Button
    Friend WithEvents toflac As System.Windows.Forms.Button
    Friend WithEvents tomp3 As System.Windows.Forms.Button
    Friend WithEvents splitcue As System.Windows.Forms.Button
    Friend WithEvents usewasapi As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents shuffle As System.Windows.Forms.CheckBox
    Friend WithEvents Button13 As System.Windows.Forms.Button

    Sub playarg()
        Dim arglist As New ArrayList
        Dim tmp As Process
        Dim instance As Integer = 0
        Dim instance1, runinstance As Integer
        Dim processes() As Process
        Dim arg As Object
        Dim runid As Integer
        Dim starttime As DateTime
        Dim params As Integer = 0
        ' Counting starts at 1 because index 0 of GetCommandLineArgs is the program's own path.
        ' Empty arguments are dropped, and with none left the sub returns before any process scan.
        For instance = 1 To Environment.GetCommandLineArgs.Count - 1
            If Environment.GetCommandLineArgs(instance) <> "" Then
                arglist.Add(Environment.GetCommandLineArgs(instance))
                params = params + 1
            End If
        Next
        ' if no parameters, exit from play arg sub
        If params = 0 Then Exit Sub
        ' sort arg list
        arglist.Sort()
        ' count PurePlayer process in memory
        instance1 = 0
        ' A process that ends during a scan throws when its name is read (Mono). The scans go on,
        ' entering the If on that error, so a process counts only when Err is clear.
        On Error Resume Next
        processes = Process.GetProcesses()
        For Each tmp In processes
            If tmp.ProcessName = "PurePlayer" Or tmp.ProcessName = "WindowsApplication1" Then 'must match the project name
                If Err.Number = 0 Then instance1 = instance1 + 1 Else Err.Clear()
            End If
        Next
        ' if more than 1, find last run instance id
        If instance1 > 1 Then
            ' The second scan records the id and start time of the first match. At the second
            ' match it compares the two start times and ends the older process. For example, if
            ' the first started at 5 s and the second at 1 s, the second is killed at once. If the
            ' second started at 9 s, runinstance is set and the first is killed after the loop.
            ' Equal times take the else branch, so the first one is killed.
            instance1 = 0
            processes = Process.GetProcesses()
            For Each tmp In processes
                If tmp.ProcessName = "PurePlayer" Or tmp.ProcessName = "WindowsApplication1" Then
                    ' In a single-line If, both Err.Clear and Continue For belong to the Else. An
                    ' unreadable process is therefore skipped without being counted or recorded.
                    If Err.Number = 0 Then instance1 = instance1 + 1 Else Err.Clear() : Continue For
                    If instance1 > 1 Then
                        ' starttime already holds the first match's start time here, because this
                        ' comparison only runs from the second match on.
                        If tmp.StartTime < starttime Then
                            tmp.Kill()
                            Exit For
                        Else
                            runinstance = 1
                            Exit For
                        End If
                    End If
                    runid = tmp.Id
                    starttime = tmp.StartTime
                End If
            Next
            ' The earlier copy was passed before the later one was reached, so it is found again
            ' by id in the same snapshot.
            If runinstance = 1 Then
                For Each tmp In processes
                    If tmp.Id = runid Then
                        tmp.Kill()
                    End If
                Next
            End If
        End If
        ' Restores normal error raising so faults in the playlist code below are not silently
        ' skipped.
        On Error GoTo 0

        For Each arg In arglist
            playlist.Items.Add(arg)
        Next

        ' The count is read after check_playlist, so only entries still in the list after it
        ' decide whether playback starts.
        check_playlist()
        ' if no file is left to play, exit from play arg sub
        If playlist.Items.Count = 0 Then Exit Sub
        ' Playback starts from the first entry, and the window is made visible before play is
        ' called.
        playlist.SelectedIndex = 0
        Me.Visible = True
        play()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mydir As String
        Dim batbdel As String
        mydir = Application.StartupPath

        ' KeyPreview sends keys to Form1_KeyDown before the focused control sees them, and the
        ' keyboard shortcuts depend on this.
        Me.KeyPreview = True
        playlist.Items.Clear()

        repeatall.Checked = False
        repeatone.Checked = False
        shuffle.Checked = False
        showcmd.Checked = False
        usewasapi.Checked = False
        driveletter.Text = ""
        output.Text = ""
        cdinfo.Text = ""

        detectcd()
        ' Seeds VB's Rnd from the system timer, so each run gets a different Rnd sequence.
        Randomize()
        ' The quotes keep a startup folder with spaces, such as C:\My Apps, as one command. With
        ' Wait set to True, Shell blocks until each hidden batch file ends, so the three run in
        ' turn and all finish before playarg.
        batbdel = """" + mydir + "\delbd.bat"""
        Shell(batbdel, vbHide, True)
        batbdel = """" + mydir + "\deltempwav.bat"""
        Shell(batbdel, vbHide, True)
        batbdel = """" + mydir + "\deltempcue.bat"""
        Shell(batbdel, vbHide, True)

        playarg()

    End Sub

    Private Sub Form1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' N, P and S typed into the drive letter box are the box's text.
        If driveletter.Focused And (e.KeyCode = Keys.N Or e.KeyCode = Keys.P Or e.KeyCode = Keys.S) Then Exit Sub
        ' Keys.Next is Page Down and Keys.Prior is Page Up. Each branch calls the matching
        ' button's Click handler, so a key and its button share one code path. Enter is not among
        ' the keys filtered out for the drive letter box.
        If e.KeyCode = Keys.N Or e.KeyCode = Keys.Next Or e.KeyCode = Keys.MediaNextTrack Then
            Button18_Click(Me, New EventArgs)
        ElseIf e.KeyCode = Keys.P Or e.KeyCode = Keys.Prior Or e.KeyCode = Keys.MediaPreviousTrack Then
            Button19_Click(Me, New EventArgs)
        ElseIf e.KeyCode = Keys.S Or e.KeyCode = Keys.MediaStop Then
            Button15_Click(Me, New EventArgs)
        ElseIf e.KeyCode = Keys.Enter Or e.KeyCode = Keys.MediaPlayPause Then
            Button3_Click(Me, New EventArgs)
        End If
    End Sub

    Private Sub playlist_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles playlist.DragEnter
        ' Only file drops are accepted. Any other data gets the no-drop cursor, and DragDrop is
        ' not raised for it.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub


    Private Sub playlist_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles playlist.DragDrop
        Dim myfiles() As String
        Dim params As Integer = 0
        Dim instance As Integer
        Dim arglist As New ArrayList
        Dim arg As Object
        myfiles = e.Data.GetData("FileDrop", False)

        For instance = 0 To myfiles.Length - 1
            arglist.Add(myfiles(instance))
            params = params + 1
        Next

        If params = 0 Then Exit Sub
        ' ArrayList.Sort uses the default string comparer, so dropped paths are appended in name
        ' order rather than in the order the shell listed them. Existing entries stay first.
        arglist.Sort()

        For Each arg In arglist
            playlist.Items.Add(arg)
        Next

        check_playlist()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim mydir, line As String
        Dim fields() As String
        mydir = Application.StartupPath
        ' The open dialog starts in the playlist folder under the program's startup directory.
        mydir = mydir + "\playlist"
        Using openFileDialog1 As New OpenFileDialog()
            openFileDialog1.InitialDirectory = mydir
            openFileDialog1.Filter = "Pur files (*.pur)|*.pur"
            openFileDialog1.Title = "Select File"

            If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(openFileDialog1.FileName)
                    With MyReader
                        .TextFieldType = FileIO.FieldType.Delimited
                        ' One line can hold several paths separated by "*". A line reading
                        ' a.mp3*b.mp3 adds two entries in that order, with no sorting and no
                        ' check_playlist.
                        .SetDelimiters("*")
                        While Not MyReader.EndOfData
                            Try
                                fields = MyReader.ReadFields()
                                For Each line In fields
                                    playlist.Items.Add(line)
                                Next
                            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                            End Try
                        End While
                    End With
                End Using
            End If
        End Using
    End Sub


End Class
