Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>What the playing tests share: watching what the program plays, and Stop.</summary>
Public Module Player

    ''' <summary>
    ''' Runs the click while a watcher notes each process the program starts as the program
    ''' folder's script (pureplayer.bat by default) and gives back its arguments, in order. A
    ''' process counts once two looks found it running (not a fork on its way to another command,
    ''' not a try that failed at once). When the stopAt-th counts, the watcher raises the hidden
    ''' Stop button's Click (the UI thread is blocked playing), and every 30 s anyway, so that a
    ''' broken job fails instead of playing on.
    ''' </summary>
    Public Function Played(f As WindowsApplication1.Form1, click As Action, Optional script As String = "pureplayer.bat", Optional stopAt As Integer = 0) As List(Of String)
        Dim cmd = Path.Combine(Application.StartupPath, script) & " ", looks As New Dictionary(Of String, Integer), seen As New List(Of String), done = False, clock = Stopwatch.StartNew()
        Dim watcher As New Thread(Sub()
                                      Do Until done
                                          For Each l In Ui.Run("pgrep", "-af """ & cmd & """").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                                              Dim pid = l.Split(" "c)(0)
                                              looks(pid) = If(looks.ContainsKey(pid), looks(pid), 0) + 1
                                              If looks(pid) <> 2 Then Continue For
                                              seen.Add(l.Substring(l.IndexOf(cmd) + cmd.Length))
                                              If seen.Count = stopAt Then Stopped(f)
                                          Next
                                          If clock.Elapsed.TotalSeconds > 30 Then Stopped(f) : clock.Restart()
                                          Thread.Sleep(50)
                                      Loop
                                  End Sub)
        watcher.Start()
        click()
        done = True
        watcher.Join()
        Return seen
    End Function

    Public Sub Stopped(f As WindowsApplication1.Form1)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.Button15, {EventArgs.Empty})
    End Sub

    Public Function Chk() As String
        Return Path.Combine(Application.StartupPath, "chk")
    End Function

End Module

''' <summary>Job 2: Play (button, double-click), Repeat One and Repeat All.</summary>
Public Class PlayTests

    Private Shared Function Tones(n As Integer, Optional s As Double = 0.3) As WindowsApplication1.Form1
        Dim w = Ui.WorkDir()
        Dim f = Ui.Shown(New WindowsApplication1.Form1())
        For i = 1 To n
            f.playlist.Items.Add(Ui.Tone(Path.Combine(w, "t" & i & ".wav"), s))
        Next
        Return f
    End Function

    <Fact>
    Public Sub PlayPlaysTheSelectedEntryAndTheNextOnes()
        Using f = Tones(3)
            f.playlist.Items(2) = Ui.Tone("t3.ape", 0.3)
            f.playlist.SelectedIndex = 1
            Assert.Equal({f.playlist.Items(1), f.playlist.Items(2)}, Played(f, Sub() f.Button3.PerformClick()))
            Assert.Equal(2, f.playlist.SelectedIndex)
            Assert.True(File.Exists(Chk))
            Assert.True(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickPlaysTheEntry()
        Using f = Tones(1)
            f.playlist.SelectedIndex = 0
            Dim dbl = Sub() GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.playlist, {EventArgs.Empty})
            Assert.Equal({f.playlist.Items(0)}, Played(f, dbl))
        End Using
    End Sub

    <Fact>
    Public Sub RepeatOnePlaysTheSameEntryUntilStopped()
        Using f = Tones(2)
            f.repeatone.Checked = True
            f.playlist.SelectedIndex = 0
            Assert.Equal({f.playlist.Items(0), f.playlist.Items(0)}, Played(f, Sub() f.Button3.PerformClick(), stopAt:=2))
            Assert.False(File.Exists(Chk))
        End Using
    End Sub

    <Fact>
    Public Sub RepeatAllStartsOverAfterTheLastEntry()
        Using f = Tones(2)
            f.repeatall.Checked = True
            f.playlist.SelectedIndex = 1
            Assert.Equal({f.playlist.Items(1), f.playlist.Items(0), f.playlist.Items(1)}, Played(f, Sub() f.Button3.PerformClick(), stopAt:=3))
        End Using
    End Sub

    <Fact>
    Public Sub AMissingFileEndsPlayback()
        Using f = Tones(2)
            f.playlist.Items.Insert(1, Path.Combine(Directory.GetCurrentDirectory(), "gone.wav"))
            f.playlist.SelectedIndex = 0
            Assert.Equal({f.playlist.Items(0)}, Played(f, Sub() f.Button3.PerformClick()))
            Assert.Equal(1, f.playlist.SelectedIndex)
            Assert.True(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PlayWithoutOneSelectedEntryAsksForOne()
        Using f = Tones(2)
            Assert.Equal({"Please select one file to play"}, Ui.Answer(Sub() f.Button3.PerformClick()))
            f.playlist.SetSelected(0, True)
            f.playlist.SetSelected(1, True)
            Assert.Equal({"Please select one file to play"}, Ui.Answer(Sub() f.Button3.PerformClick()))
        End Using
    End Sub

End Class
