Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Helpers for both parts' tests: a working folder, audio made with sox, and a user's answers to
''' the dialogs that a click opens.
''' </summary>
Public Module Ui

    ''' <summary>A new empty working folder, made current (the stand-in disc "e:" lies in it).</summary>
    Public Function WorkDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), "pp-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(d)
        Directory.SetCurrentDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Makes a tone of the given seconds with sox; the format follows the extension. sox writes no
    ''' APE: Debian's jmac compresses its WAV into one.
    ''' </summary>
    Public Function Tone(file As String, Optional seconds As Double = 0.5) As String
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)))
        Dim made = If(file.EndsWith(".ape"), file & ".wav", file)
        Run("sox", "-n -r 44100 -c 2 -b 16 """ & made & """ synth " & seconds.ToString(Globalization.CultureInfo.InvariantCulture) & " sine 440")
        If made <> file Then Run("java", "-jar /usr/share/java/jmac.jar c2 """ & made & """ """ & file & """") : IO.File.Delete(made)
        Return Path.GetFullPath(file)
    End Function

    ''' <summary>
    ''' A stand-in disc laid out as the README says: the folder "e:" in the working folder with one
    ''' WAV a track, and beside the folder a link "e:\Track01.cda" to each track.
    ''' </summary>
    Public Sub Disc(tracks As Integer, Optional seconds As Double = 0.5)
        For i = 1 To tracks
            Dim track = "Track" & i.ToString("00")
            Tone("e:/" & track & ".wav", seconds)
            File.Move("e:/" & track & ".wav", "e:/" & track & ".cda")
            Run("ln", "-s e:/" & track & ".cda ""e:\" & track & ".cda""")
        Next
    End Sub

    Public Function Run(exe As String, args As String) As String
        Dim p = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim o = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return o
    End Function

    ''' <summary>Shows the form as the program does, so that its Load runs.</summary>
    Public Function Shown(Of T As Form)(f As T) As T
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Runs a click. Each modal dialog that it opens is answered by the next of the answers (a
    ''' message box without one gets OK pressed); returns each dialog's message, or its title.
    ''' </summary>
    Public Function Answer(click As Action, ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim said As New List(Of String)
        Ticking(300, Sub()
                         Dim d = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal)
                         If d Is Nothing OrElse said.Count > 0 AndAlso d.Tag Is said Then Return
                         d.Tag = said
                         Dim text = d.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                         said.Add(If(text Is Nothing, d.Text, CStr(text.GetValue(d))))
                         If said.Count <= answers.Length Then answers(said.Count - 1)(d) Else Press(d, "OK")
                     End Sub, click)
        Return said
    End Function

    ''' <summary>Runs a click while a timer calls tick every interval ms.</summary>
    Public Sub Ticking(interval As Integer, tick As Action, click As Action)
        Dim t As New Timer With {.Interval = interval}
        AddHandler t.Tick, Sub() tick()
        t.Start()
        Try
            click()
        Finally
            t.Stop()
        End Try
    End Sub

    ''' <summary>Clicks the dialog's button that has this text.</summary>
    Public Sub Press(d As Form, text As String)
        Controls(d).OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Sub

    ''' <summary>Types into the focused box of the dialog under Xvfb, as a user does, and presses Enter.</summary>
    Public Function Typed(text As String) As Action(Of Form)
        Return Sub(d)
                   Run("xdotool", "type --delay 15 """ & text & """")
                   Run("xdotool", "key Return")
               End Sub
    End Function

    ''' <summary>Opens the folder dialog's tree down to the folder, selects it and presses OK, as a user does.</summary>
    Public Function Chosen(folder As String) As Action(Of Form)
        Return Sub(d)
                   Dim tree = Controls(d).OfType(Of TreeView)().Single()
                   Dim node = tree.Nodes(0)
                   node.Expand()
                   node = node.Nodes.Cast(Of TreeNode)().First(Function(n) CStr(n.Tag) = "/")
                   For Each part In folder.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                       node.Expand()
                       Application.DoEvents()
                       node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = part)
                   Next
                   tree.SelectedNode = node
                   Press(d, "OK")
               End Sub
    End Function

    Public Function Controls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Controls(x)))
    End Function

End Module
