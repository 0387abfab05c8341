' Stops and checks the external audio player and converter processes the form launches, finding
' them by exact name in the system process list. Stopplay kills every known player and converter
' in two passes 200 ms apart, removes the current disc track file through a batch script, and
' resets the status label and window title. stopjustplay kills only the playback tools and leaves
' converters running. checkrunning reports whether any of those tools is alive, looking up to
' three times before it answers False. Each pass takes a fresh Process.GetProcesses snapshot, and
' all waiting is done by sleeping on the calling thread.
Imports System.Diagnostics
Imports System.Reflection

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Full path of a track file that Stopplay deletes when playback stops; the value "123" marks
    ''' that there is nothing to delete.
    ''' </summary>
    Dim bdtrack As String
    ''' <summary>
    ''' Both stop routines set this to False before they scan for processes.
    ''' </summary>
    Dim b As Boolean

    ''' <summary>
    ''' Blocks the caller for at least 300 ms plus the batch's run time, because it sleeps twice and
    ''' Shell waits for delmy.bat to finish.
    ''' </summary>
    Private Sub Stopplay()
        ' A process that ends during a scan throws when its name is read (Mono); the scan goes on.
        On Error Resume Next
        Dim myProcess As Process
        Dim myProcesses() As Process

        ' Folder of the running executable; delmy.bat is looked for there.
        Dim path As String = Application.StartupPath


        Me.b = False
        ' The names are compared as exact strings, so the bare name and its ".exe" and " *32"
        ' spellings are each listed. If reading a name throws, Resume Next continues into the If
        ' body, so Kill is attempted on that process and any error it raises is skipped as well.
        myProcesses = Process.GetProcesses()
        For Each myProcess In myProcesses

            If myProcess.ProcessName = "flacplay" _
Or myProcess.ProcessName = "play" Or myProcess.ProcessName = "freaccmd" Or myProcess.ProcessName = "mppdec" _
Or myProcess.ProcessName = "ffmpeg" Or myProcess.ProcessName = "shntool" Or myProcess.ProcessName = "MAC" Or myProcess.ProcessName = "sox" _
Or myProcess.ProcessName = "flacplay.exe" Or myProcess.ProcessName = "play.exe" Or myProcess.ProcessName = "mppdec.exe" Or myProcess.ProcessName = "freaccmd.exe" _
Or myProcess.ProcessName = "ffmpeg.exe" Or myProcess.ProcessName = "shntool.exe" Or myProcess.ProcessName = "MAC.exe" Or myProcess.ProcessName = "sox.exe" _
Or myProcess.ProcessName = "flacplay.exe *32" Or myProcess.ProcessName = "play.exe  *32" Or myProcess.ProcessName = "freaccmd.exe *32" _
Or myProcess.ProcessName = "ffmpeg.exe  *32" Or myProcess.ProcessName = "shntool.exe *32" Or myProcess.ProcessName = "MAC.exe *32" Or myProcess.ProcessName = "sox.exe *32" _
Or myProcess.ProcessName = "flacplay_wasapi" Or myProcess.ProcessName = "flacplay_wasapi.exe" Or myProcess.ProcessName = "flacplay_wasapi.exe *32" _
Or myProcess.ProcessName = "flacplay *32" Or myProcess.ProcessName = "play *32" Or myProcess.ProcessName = "freaccmd *32" _
Or myProcess.ProcessName = "ffmpeg *32" Or myProcess.ProcessName = "shntool *32" Or myProcess.ProcessName = "MAC *32" _
Or myProcess.ProcessName = "flacplay_wasapi *32" Or myProcess.ProcessName = "mppdec *32" Or myProcess.ProcessName = "mppdec.exe *32" Then

                ' Kill asks the system to end the process and returns without waiting for it to
                ' exit.
                myProcess.Kill()

            End If
        Next
        ' After the pause a new snapshot is scanned, so a matching process that appeared after the
        ' first snapshot is also killed.
        Threading.Thread.Sleep(200)
        myProcesses = Process.GetProcesses()
        For Each myProcess In myProcesses

            If myProcess.ProcessName = "flacplay" _
Or myProcess.ProcessName = "play" Or myProcess.ProcessName = "freaccmd" _
Or myProcess.ProcessName = "ffmpeg" Or myProcess.ProcessName = "shntool" Or myProcess.ProcessName = "MAC" Or myProcess.ProcessName = "sox" _
Or myProcess.ProcessName = "flacplay.exe" Or myProcess.ProcessName = "play.exe" Or myProcess.ProcessName = "freaccmd.exe" _
Or myProcess.ProcessName = "ffmpeg.exe" Or myProcess.ProcessName = "shntool.exe" Or myProcess.ProcessName = "MAC.exe" Or myProcess.ProcessName = "sox.exe" _
Or myProcess.ProcessName = "flacplay.exe *32" Or myProcess.ProcessName = "play.exe *32" Or myProcess.ProcessName = "freaccmd.exe *32" _
Or myProcess.ProcessName = "ffmpeg.exe  *32" Or myProcess.ProcessName = "shntool.exe *32" Or myProcess.ProcessName = "MAC.exe *32" _
Or myProcess.ProcessName = "sox.exe *32" Or myProcess.ProcessName = "flacplay_wasapi" Or myProcess.ProcessName = "flacplay_wasapi.exe" _
Or myProcess.ProcessName = "flacplay_wasapi.exe *32" Or myProcess.ProcessName = "flacplay *32" Or myProcess.ProcessName = "play *32" Or myProcess.ProcessName = "freaccmd *32" Or myProcess.ProcessName = "ffmpeg *32" _
Or myProcess.ProcessName = "shntool *32" Or myProcess.ProcessName = "MAC *32" Or myProcess.ProcessName = "flacplay_wasapi *32" Or myProcess.ProcessName = "mppdec" _
Or myProcess.ProcessName = "mppdec *32" Or myProcess.ProcessName = "mppdec.exe" Or myProcess.ProcessName = "mppdec.exe *32" Then

                myProcess.Kill()

            End If
        Next
        ' Set only after both kill passes have run.
        output.Text = "Stopping"
        ' The file is removed only if it exists, bdtrack is not "123", and the path contains
        ' "pureplayer" (in any case) followed later by "bd", so only the player's own disc track
        ' files qualify.
        If bdtrack <> "123" And System.IO.File.Exists(bdtrack) _
            And LCase(bdtrack) Like "*pureplayer*bd*" And Not bdtrack Like "*[&|<>^%""]*" Then
            ' Shell runs the batch hidden and, with Wait set to True, returns only when it exits.
            ' With path "C:\PurePlayer" and bdtrack "C:\PurePlayer\bd01.wav", the command is
            ' "C:\PurePlayer\delmy.bat" "C:\PurePlayer\bd01.wav". The character test keeps
            ' characters that cmd treats specially out of that quoted argument. Because And does
            ' not short-circuit, every test in the condition is evaluated even after one fails.
            Shell("""" & path & "\delmy.bat"" """ & bdtrack & """", vbHide, True)
        End If
        ' Pauses briefly before the status label shows "Stopped".
        Threading.Thread.Sleep(100)
        output.Text = "Stopped"

        Me.Text = "PurePlayer"
    End Sub

    ''' <summary>
    ''' Kills only flacplay, flacplay_wasapi and play in their name spellings, using the same
    ''' two-pass scan as Stopplay. Converters keep running, the disc track file is kept, and the
    ''' window title is unchanged. It blocks for about 300 ms.
    ''' </summary>
    Private Sub stopjustplay()
        ' A process that ends during a scan throws when its name is read (Mono); the scan goes on.
        On Error Resume Next
        Dim myProcess As Process
        Dim myProcesses() As Process


        Me.b = False
        ' As in Stopplay, a name read that throws lets the If body run, so Kill is attempted on
        ' that process and its error is skipped.
        myProcesses = Process.GetProcesses()
        For Each myProcess In myProcesses

            If myProcess.ProcessName = "flacplay" _
Or myProcess.ProcessName = "play" _
Or myProcess.ProcessName = "flacplay.exe" Or myProcess.ProcessName = "play.exe" _
Or myProcess.ProcessName = "flacplay.exe *32" Or myProcess.ProcessName = "play.exe *32" _
Or myProcess.ProcessName = "flacplay_wasapi" Or myProcess.ProcessName = "flacplay_wasapi.exe" _
Or myProcess.ProcessName = "flacplay_wasapi.exe *32" Or myProcess.ProcessName = "flacplay *32" Or myProcess.ProcessName = "play *32" _
Or myProcess.ProcessName = "flacplay_wasapi *32" Then

                myProcess.Kill()

            End If
        Next
        ' The second pass catches a player that appeared after the first snapshot.
        Threading.Thread.Sleep(200)
        myProcesses = Process.GetProcesses()
        For Each myProcess In myProcesses

            If myProcess.ProcessName = "flacplay" _
Or myProcess.ProcessName = "play" _
Or myProcess.ProcessName = "flacplay.exe" Or myProcess.ProcessName = "play.exe" _
Or myProcess.ProcessName = "flacplay.exe *32" Or myProcess.ProcessName = "play.exe *32" _
Or myProcess.ProcessName = "flacplay_wasapi" Or myProcess.ProcessName = "flacplay_wasapi.exe" _
Or myProcess.ProcessName = "flacplay_wasapi.exe *32" Or myProcess.ProcessName = "flacplay *32" Or myProcess.ProcessName = "play *32" _
Or myProcess.ProcessName = "flacplay_wasapi *32" Then

                myProcess.Kill()

            End If
        Next
        ' The label is updated only after both passes.
        output.Text = "Stopping"
        Threading.Thread.Sleep(100)
        output.Text = "Stopped"
    End Sub

    ''' <summary>
    ''' Returns True as soon as any scan finds a listed name. It returns False only after three
    ''' scans find none: the first at once, the second after 70 ms and the third after a further 50
    ''' ms. A False answer therefore takes at least 120 ms, and a tool seen in any of the three
    ''' snapshots counts as running.
    ''' </summary>
    Private Function checkrunning() As Boolean
        ' A process that ends during a scan throws when its name is read (Mono). The scan goes on,
        ' entering the If on that error, so a process counts only when Err is clear.
        On Error Resume Next
        Dim myProcess As Process
        Dim myProcesses() As Process
        ' Uses the same name list as Stopplay except mppdec, with a fresh snapshot taken for each
        ' of the three scans.
        myProcesses = Process.GetProcesses()
        For Each myProcess In myProcesses

            If myProcess.ProcessName = "flacplay" _
Or myProcess.ProcessName = "play" Or myProcess.ProcessName = "freaccmd" Or myProcess.ProcessName = "ffmpeg" _
Or myProcess.ProcessName = "shntool" Or myProcess.ProcessName = "MAC" Or myProcess.ProcessName = "sox" _
Or myProcess.ProcessName = "flacplay.exe" Or myProcess.ProcessName = "play.exe" Or myProcess.ProcessName = "freaccmd.exe" _
Or myProcess.ProcessName = "ffmpeg.exe" Or myProcess.ProcessName = "shntool.exe" Or myProcess.ProcessName = "MAC.exe" Or myProcess.ProcessName = "sox.exe" _
Or myProcess.ProcessName = "flacplay.exe *32" Or myProcess.ProcessName = "play.exe  *32" Or myProcess.ProcessName = "freaccmd.exe *32" _
Or myProcess.ProcessName = "ffmpeg.exe  *32" Or myProcess.ProcessName = "shntool.exe *32" Or myProcess.ProcessName = "MAC.exe *32" Or myProcess.ProcessName = "sox.exe *32" _
Or myProcess.ProcessName = "flacplay_wasapi" Or myProcess.ProcessName = "flacplay_wasapi.exe" Or myProcess.ProcessName = "flacplay_wasapi.exe *32" _
Or myProcess.ProcessName = "flacplay *32" Or myProcess.ProcessName = "play *32" Or myProcess.ProcessName = "freaccmd *32" _
Or myProcess.ProcessName = "ffmpeg *32" Or myProcess.ProcessName = "shntool *32" Or myProcess.ProcessName = "MAC *32" Or myProcess.ProcessName = "flacplay_wasapi *32" Then

                ' Err is nonzero only when reading this process's name threw. Clearing it means
                ' the next process is judged by its own name and not by the earlier failure.
                If Err.Number = 0 Then Return True Else Err.Clear()


            End If
        Next
        ' The second look comes 70 ms after the first.
        Threading.Thread.Sleep(70)
        myProcesses = Process.GetProcesses()
        For Each myProcess In myProcesses

            If myProcess.ProcessName = "flacplay" _
Or myProcess.ProcessName = "play" Or myProcess.ProcessName = "freaccmd" Or myProcess.ProcessName = "ffmpeg" _
Or myProcess.ProcessName = "shntool" Or myProcess.ProcessName = "MAC" Or myProcess.ProcessName = "sox" _
Or myProcess.ProcessName = "flacplay.exe" Or myProcess.ProcessName = "play.exe" Or myProcess.ProcessName = "freaccmd.exe" _
Or myProcess.ProcessName = "ffmpeg.exe" Or myProcess.ProcessName = "shntool.exe" Or myProcess.ProcessName = "MAC.exe" Or myProcess.ProcessName = "sox.exe" _
Or myProcess.ProcessName = "flacplay.exe *32" Or myProcess.ProcessName = "play.exe  *32" Or myProcess.ProcessName = "freaccmd.exe *32" _
Or myProcess.ProcessName = "ffmpeg.exe  *32" Or myProcess.ProcessName = "shntool.exe *32" Or myProcess.ProcessName = "MAC.exe *32" Or myProcess.ProcessName = "sox.exe *32" _
Or myProcess.ProcessName = "flacplay_wasapi" Or myProcess.ProcessName = "flacplay_wasapi.exe" Or myProcess.ProcessName = "flacplay_wasapi.exe *32" _
Or myProcess.ProcessName = "flacplay *32" Or myProcess.ProcessName = "play *32" Or myProcess.ProcessName = "freaccmd *32" _
Or myProcess.ProcessName = "ffmpeg *32" Or myProcess.ProcessName = "shntool *32" Or myProcess.ProcessName = "MAC *32" Or myProcess.ProcessName = "flacplay_wasapi *32" Then

                If Err.Number = 0 Then Return True Else Err.Clear()


            End If
        Next
        ' The third and last look follows after a shorter 50 ms pause.
        Threading.Thread.Sleep(50)
        myProcesses = Process.GetProcesses()
        For Each myProcess In myProcesses

            If myProcess.ProcessName = "flacplay" _
Or myProcess.ProcessName = "play" Or myProcess.ProcessName = "freaccmd" Or myProcess.ProcessName = "ffmpeg" _
Or myProcess.ProcessName = "shntool" Or myProcess.ProcessName = "MAC" Or myProcess.ProcessName = "sox" _
Or myProcess.ProcessName = "flacplay.exe" Or myProcess.ProcessName = "play.exe" Or myProcess.ProcessName = "freaccmd.exe" _
Or myProcess.ProcessName = "ffmpeg.exe" Or myProcess.ProcessName = "shntool.exe" Or myProcess.ProcessName = "MAC.exe" Or myProcess.ProcessName = "sox.exe" _
Or myProcess.ProcessName = "flacplay.exe *32" Or myProcess.ProcessName = "play.exe  *32" Or myProcess.ProcessName = "freaccmd.exe *32" _
Or myProcess.ProcessName = "ffmpeg.exe  *32" Or myProcess.ProcessName = "shntool.exe *32" Or myProcess.ProcessName = "MAC.exe *32" Or myProcess.ProcessName = "sox.exe *32" _
Or myProcess.ProcessName = "flacplay_wasapi" Or myProcess.ProcessName = "flacplay_wasapi.exe" Or myProcess.ProcessName = "flacplay_wasapi.exe *32" _
Or myProcess.ProcessName = "flacplay *32" Or myProcess.ProcessName = "play *32" Or myProcess.ProcessName = "freaccmd *32" _
Or myProcess.ProcessName = "ffmpeg *32" Or myProcess.ProcessName = "shntool *32" Or myProcess.ProcessName = "MAC *32" Or myProcess.ProcessName = "flacplay_wasapi *32" Then

                If Err.Number = 0 Then Return True Else Err.Clear()


            End If
        Next
        ' Reached only when none of the three snapshots held a listed name that could be read
        ' without error.
        Return False

    End Function

End Class
