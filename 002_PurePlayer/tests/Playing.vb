Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' What the playing tests watch: the players and the program's scripts that start while a click
''' runs (read from /proc, without starting a process, so the program's process scans see none
''' come and go), and keys or double-clicks raised on the form as a user's would be.
''' </summary>
Public Module Playing

    ''' <summary>The command lines (argv) of the program's scripts and players now running.</summary>
    Public Function Running() As List(Of String())
        Dim found As New List(Of String())
        For Each d In Directory.GetDirectories("/proc").Where(Function(x) Path.GetFileName(x).All(AddressOf Char.IsDigit))
            Try
                Dim argv = Text.Encoding.UTF8.GetString(File.ReadAllBytes(d & "/cmdline")).TrimEnd(ChrW(0)).Split(ChrW(0))
                If argv(0).EndsWith("/.stubs/play") Or argv.Length > 1 AndAlso argv(1).EndsWith(".bat") Then
                    found.Add({Path.GetFileName(d)}.Concat(argv).ToArray())
                End If
            Catch ex As IOException
            End Try
        Next
        Return found
    End Function

    ''' <summary>
    ''' Runs a click and returns, in order, the argv of each player or script started meanwhile
    ''' (pid first). After the stopAfter-th player (or 40 s) the stop action runs (Stop by default).
    ''' </summary>
    Public Function Started(f As PurePlayer.Form1, click As Action, Optional stopAfter As Integer = 0, Optional [stop] As Action = Nothing) As List(Of String())
        Dim seen As New List(Of String())
        Dim stopped = False
        Dim clock = Stopwatch.StartNew()
        Ui.Ticking(100, Sub()
                            Look(seen)
                            If Not stopped And (stopAfter > 0 And Players(seen).Count >= stopAfter Or clock.Elapsed.TotalSeconds > 40) Then
                                stopped = True
                                If [stop] Is Nothing Then f.Button15.PerformClick() Else [stop]()
                            End If
                        End Sub, click)
        Return seen
    End Function

    ''' <summary>Adds to seen each player or script now running that it does not hold yet.</summary>
    Public Sub Look(seen As List(Of String()))
        For Each argv In Running()
            If Not seen.Any(Function(s) s(0) = argv(0) And s(1) = argv(1)) Then seen.Add(argv)
        Next
    End Sub

    ''' <summary>The files that the players among them played.</summary>
    Public Function Players(started As List(Of String())) As List(Of String)
        Return started.Where(Function(a) a(1).EndsWith("/.stubs/play")).Select(Function(a) a.Last().Replace("\", "/")).ToList()
    End Function

    ''' <summary>Other processes that start and end all the time, as on a busy desktop; Kill ends them.</summary>
    Public Function Churn() As Process
        Return Process.Start("sh", "-c ""while :; do /bin/true; done""")
    End Function

    ''' <summary>Raises a protected On... event method, as a key press or double-click would.</summary>
    Public Sub Raise(c As Control, name As String, e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Public Sub Key(f As Form, k As Keys)
        Raise(f, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    ''' <summary>Makes album.flac (1.5 s) and album.cue, which splits it into two tracks; returns the cue's path.</summary>
    Public Function Album(fileLine As String) As String
        Ui.Tone("album.flac", 1.5)
        File.WriteAllLines("album.cue", {fileLine, "TRACK 01 AUDIO", "INDEX 01 00:00:00", "TRACK 02 AUDIO", "INDEX 01 00:01:00"})
        Return Path.GetFullPath("album.cue")
    End Function

    ''' <summary>Adds the files to the list, as a saved playlist or the command line would.</summary>
    Public Function Listed(f As PurePlayer.Form1, ParamArray files() As String) As PurePlayer.Form1
        For Each x In files
            f.playlist.Items.Add(x)
        Next
        Return f
    End Function

End Module
