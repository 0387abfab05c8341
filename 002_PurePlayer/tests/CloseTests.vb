Imports System.IO
Imports System.Linq
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Tests for what Form1 does on closing and for the readme button. Each test holds the form in
''' Using, so the form is disposed even when an assert fails.
''' </summary>
Public Class CloseTests

    <Fact>
    Public Sub ClosingRemovesTempChkAndTheLeftoverCopies()
        Ui.WorkDir()
        Dim dir = Application.StartupPath
        Using f = Ui.Shown(New PurePlayer.Form1())
            ' Each relative name is prefixed with the program folder. This puts files in the temp,
            ' tempwav and tempcue subfolders and, for chk and the bd names, directly in the
            ' folder.
            Dim leftovers = {"temp/Track01.wav", "chk", "bd.wav", "bd3.ape", "tempwav/a.wav", "tempcue/split-track01.wav"}.Select(Function(x) dir & "/" & x).ToArray()
            For Each x In leftovers
                Directory.CreateDirectory(Path.GetDirectoryName(x))
                File.WriteAllText(x, "")
            Next
            ' Close runs the form's closing handling while all six files exist. Afterwards every
            ' one of them must be gone, and the temp folder itself removed too.
            f.Close()
            For Each x In leftovers
                Assert.False(File.Exists(x), x)
            Next
            Assert.False(Directory.Exists(dir & "/temp"))
        End Using
    End Sub

    <Fact>
    Public Sub ReadmeOpensTheProgramsReadmeInNotepad()
        Ui.WorkDir()
        Using f = Ui.Shown(New PurePlayer.Form1())
            ' The lookup starts before the click so it is already waiting. xdotool search --sync
            ' blocks until a window named readme.txt appears, and timeout ends it after 20 s; the
            ' first output line is the window id, whose title is read before the window is killed.
            Dim shown = Task.Run(Function()
                                     Dim id = Ui.Run("timeout", "20 xdotool search --sync --name readme.txt").Split({vbLf}, StringSplitOptions.None)(0)
                                     Dim title = Ui.Run("xdotool", "getwindowname " & id).Trim()
                                     Ui.Run("xdotool", "windowkill " & id)
                                     Return title
                                 End Function)
            f.Button11.PerformClick()
            ' shown.Result blocks until the task ends. The title must be the full readme path, and
            ' the file it names must contain the word Play.
            Assert.Equal(Application.StartupPath & "/readme.txt", shown.Result)
            Assert.Contains("Play", File.ReadAllText(shown.Result))
        End Using
    End Sub

End Class
