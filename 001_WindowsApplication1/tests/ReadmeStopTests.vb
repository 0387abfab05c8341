Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>Job 5: Readme, and the hidden Stop button.</summary>
Public Class ReadmeStopTests

    <Fact>
    Public Sub ReadmeShowsTheProgramsReadmeInNotepadUntilClosed()
        Ui.WorkDir()
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            Dim shown As String = Nothing
            ' A second thread plays the user, since Button11's click is expected not to return
            ' while the window is open. It waits up to 10 s for a window named readme.txt and
            ' records the running xmessage command lines. Then it focuses that window and presses
            ' Return to close it.
            Dim user As New Thread(Sub()
                                       Dim w = Ui.Run("timeout", "10 xdotool search --sync --name readme.txt").Trim()
                                       shown = Ui.Run("pgrep", "-af xmessage")
                                       Ui.Run("xdotool", "windowfocus --sync " & w & " key Return")
                                   End Sub)
            user.Start()
            f.Button11.PerformClick()
            user.Join()
            ' xmessage must have been given the program folder's readme.txt with -file.
            Assert.Contains("-file " & Path.Combine(Application.StartupPath, "readme.txt"), shown)
        End Using
    End Sub

    <Fact>
    Public Sub StopEndsThePlayingScript()
        Dim w = Ui.WorkDir()
        Using f = Ui.Shown(New WindowsApplication1.Form1())
            f.playlist.Items.Add(Ui.Tone(Path.Combine(w, "long.wav"), 4))
            f.playlist.SelectedIndex = 0
            Dim took = Diagnostics.Stopwatch.StartNew()
            ' The tone lasts 4 s and Stop is raised on its first counted play, so finishing under
            ' 4 s shows that Stop cut playback short.
            Assert.Single(Played(f, Sub() f.Button3.PerformClick(), stopAt:=1))
            Assert.True(took.Elapsed.TotalSeconds < 4)
            Assert.False(File.Exists(Chk))
            ' pgrep prints nothing once no pureplayer.bat process is left running.
            Assert.Equal("", Ui.Run("pgrep", "-f " & Path.Combine(Application.StartupPath, "pureplayer.bat")))
        End Using
    End Sub

End Class
