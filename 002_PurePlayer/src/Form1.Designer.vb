<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.driveletter = New System.Windows.Forms.TextBox()
        Me.cdinfo = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.towav = New System.Windows.Forms.Button()
        Me.toflac = New System.Windows.Forms.Button()
        Me.tomp3 = New System.Windows.Forms.Button()
        Me.splitcue = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.usewasapi = New System.Windows.Forms.CheckBox()
        Me.showcmd = New System.Windows.Forms.CheckBox()
        Me.output = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.repeatone = New System.Windows.Forms.CheckBox()
        Me.repeatall = New System.Windows.Forms.CheckBox()
        Me.shuffle = New System.Windows.Forms.CheckBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.playlist = New System.Windows.Forms.ListBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.selectall = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Transparent
        Me.Button2.Location = New System.Drawing.Point(7, 9)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(132, 23)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "Load CD Tracks"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(144, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "CD Drive Letter:"
        '
        'driveletter
        '
        Me.driveletter.BackColor = System.Drawing.Color.WhiteSmoke
        Me.driveletter.Location = New System.Drawing.Point(237, 11)
        Me.driveletter.Name = "driveletter"
        Me.driveletter.Size = New System.Drawing.Size(22, 20)
        Me.driveletter.TabIndex = 2
        '
        'cdinfo
        '
        Me.cdinfo.AutoSize = True
        Me.cdinfo.Location = New System.Drawing.Point(265, 14)
        Me.cdinfo.Name = "cdinfo"
        Me.cdinfo.Size = New System.Drawing.Size(80, 15)
        Me.cdinfo.TabIndex = 3
        Me.cdinfo.Text = ""
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.Transparent
        Me.Button5.Location = New System.Drawing.Point(7, 38)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(132, 23)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "PlayCD Mixed Mode"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(145, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(270, 15)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Rip first track, keep ripping the rest while playing"
        '
        'towav
        '
        Me.towav.BackColor = System.Drawing.Color.Transparent
        Me.towav.Location = New System.Drawing.Point(7, 67)
        Me.towav.Name = "towav"
        Me.towav.Size = New System.Drawing.Size(70, 23)
        Me.towav.TabIndex = 6
        Me.towav.Text = "To WAV"
        Me.towav.UseVisualStyleBackColor = False
        '
        'toflac
        '
        Me.toflac.BackColor = System.Drawing.Color.Transparent
        Me.toflac.Location = New System.Drawing.Point(80, 67)
        Me.toflac.Name = "toflac"
        Me.toflac.Size = New System.Drawing.Size(70, 23)
        Me.toflac.TabIndex = 7
        Me.toflac.Text = "To FLAC"
        Me.toflac.UseVisualStyleBackColor = False
        '
        'tomp3
        '
        Me.tomp3.BackColor = System.Drawing.Color.Transparent
        Me.tomp3.Location = New System.Drawing.Point(153, 67)
        Me.tomp3.Name = "tomp3"
        Me.tomp3.Size = New System.Drawing.Size(70, 23)
        Me.tomp3.TabIndex = 8
        Me.tomp3.Text = "To MP3"
        Me.tomp3.UseVisualStyleBackColor = False
        '
        'splitcue
        '
        Me.splitcue.BackColor = System.Drawing.Color.Transparent
        Me.splitcue.Location = New System.Drawing.Point(226, 67)
        Me.splitcue.Name = "splitcue"
        Me.splitcue.Size = New System.Drawing.Size(70, 23)
        Me.splitcue.TabIndex = 9
        Me.splitcue.Text = "Split cue"
        Me.splitcue.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Transparent
        Me.Button1.Location = New System.Drawing.Point(299, 67)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(132, 23)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "Play selected as WAV"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(437, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(140, 15)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Convert the selected tracks"
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.Transparent
        Me.Button8.Location = New System.Drawing.Point(587, 10)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(84, 23)
        Me.Button8.TabIndex = 12
        Me.Button8.Text = "Load file"
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.Transparent
        Me.Button7.Location = New System.Drawing.Point(587, 36)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(84, 23)
        Me.Button7.TabIndex = 13
        Me.Button7.Text = "Load folder"
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.Transparent
        Me.Button4.Location = New System.Drawing.Point(477, 36)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(105, 23)
        Me.Button4.TabIndex = 14
        Me.Button4.Text = "Load folder tree"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.Transparent
        Me.Button6.Location = New System.Drawing.Point(587, 62)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(84, 23)
        Me.Button6.TabIndex = 15
        Me.Button6.Text = "Load playlist"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'PictureBox2
        '
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Location = New System.Drawing.Point(686, 11)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(88, 63)
        Me.PictureBox2.TabIndex = 16
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.Color.Transparent
        Me.Button11.Location = New System.Drawing.Point(718, 77)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(56, 26)
        Me.Button11.TabIndex = 17
        Me.Button11.Text = "Readme"
        Me.Button11.UseVisualStyleBackColor = False
        '
        'usewasapi
        '
        Me.usewasapi.AutoSize = True
        Me.usewasapi.Location = New System.Drawing.Point(7, 109)
        Me.usewasapi.Name = "usewasapi"
        Me.usewasapi.Size = New System.Drawing.Size(70, 19)
        Me.usewasapi.TabIndex = 18
        Me.usewasapi.Text = "WASAPI"
        Me.usewasapi.UseVisualStyleBackColor = True
        '
        'showcmd
        '
        Me.showcmd.AutoSize = True
        Me.showcmd.Location = New System.Drawing.Point(85, 109)
        Me.showcmd.Name = "showcmd"
        Me.showcmd.Size = New System.Drawing.Size(80, 19)
        Me.showcmd.TabIndex = 19
        Me.showcmd.Text = "Show cmd"
        Me.showcmd.UseVisualStyleBackColor = True
        '
        'output
        '
        Me.output.AutoSize = True
        Me.output.Location = New System.Drawing.Point(180, 112)
        Me.output.Name = "output"
        Me.output.Size = New System.Drawing.Size(300, 15)
        Me.output.TabIndex = 20
        Me.output.Text = ""
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(520, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 15)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Repeat:"
        '
        'repeatone
        '
        Me.repeatone.AutoSize = True
        Me.repeatone.Location = New System.Drawing.Point(572, 109)
        Me.repeatone.Name = "repeatone"
        Me.repeatone.Size = New System.Drawing.Size(49, 19)
        Me.repeatone.TabIndex = 22
        Me.repeatone.Text = "One"
        Me.repeatone.UseVisualStyleBackColor = True
        '
        'repeatall
        '
        Me.repeatall.AutoSize = True
        Me.repeatall.Location = New System.Drawing.Point(624, 109)
        Me.repeatall.Name = "repeatall"
        Me.repeatall.Size = New System.Drawing.Size(39, 19)
        Me.repeatall.TabIndex = 23
        Me.repeatall.Text = "All"
        Me.repeatall.UseVisualStyleBackColor = True
        '
        'shuffle
        '
        Me.shuffle.AutoSize = True
        Me.shuffle.Location = New System.Drawing.Point(670, 109)
        Me.shuffle.Name = "shuffle"
        Me.shuffle.Size = New System.Drawing.Size(65, 19)
        Me.shuffle.TabIndex = 24
        Me.shuffle.Text = "Shuffle"
        Me.shuffle.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.Location = New System.Drawing.Point(740, 106)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(34, 24)
        Me.PictureBox3.TabIndex = 25
        '
        'playlist
        '
        Me.playlist.AllowDrop = True
        Me.playlist.BackColor = System.Drawing.Color.WhiteSmoke
        Me.playlist.FormattingEnabled = True
        Me.playlist.HorizontalScrollbar = True
        Me.playlist.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.playlist.Location = New System.Drawing.Point(7, 132)
        Me.playlist.Name = "playlist"
        Me.playlist.Size = New System.Drawing.Size(769, 349)
        Me.playlist.TabIndex = 26
        '
        'Button12
        '
        Me.Button12.BackColor = System.Drawing.Color.Transparent
        Me.Button12.Location = New System.Drawing.Point(7, 490)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(68, 23)
        Me.Button12.TabIndex = 27
        Me.Button12.Text = "Remove"
        Me.Button12.UseVisualStyleBackColor = False
        '
        'Button17
        '
        Me.Button17.BackColor = System.Drawing.Color.Transparent
        Me.Button17.Location = New System.Drawing.Point(80, 490)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(48, 23)
        Me.Button17.TabIndex = 28
        Me.Button17.Text = "Up"
        Me.Button17.UseVisualStyleBackColor = False
        '
        'Button16
        '
        Me.Button16.BackColor = System.Drawing.Color.Transparent
        Me.Button16.Location = New System.Drawing.Point(131, 490)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(47, 23)
        Me.Button16.TabIndex = 29
        Me.Button16.Text = "Down"
        Me.Button16.UseVisualStyleBackColor = False
        '
        'selectall
        '
        Me.selectall.BackColor = System.Drawing.Color.Transparent
        Me.selectall.Location = New System.Drawing.Point(181, 490)
        Me.selectall.Name = "selectall"
        Me.selectall.Size = New System.Drawing.Size(70, 23)
        Me.selectall.TabIndex = 30
        Me.selectall.Text = "Select All"
        Me.selectall.UseVisualStyleBackColor = False
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.Color.Transparent
        Me.Button13.Location = New System.Drawing.Point(782, 132)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(40, 23)
        Me.Button13.TabIndex = 31
        Me.Button13.Text = "Up"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Button19
        '
        Me.Button19.BackColor = System.Drawing.Color.Transparent
        Me.Button19.Location = New System.Drawing.Point(290, 503)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(69, 27)
        Me.Button19.TabIndex = 32
        Me.Button19.Text = "Previous"
        Me.Button19.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.Transparent
        Me.Button3.Location = New System.Drawing.Point(362, 503)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(69, 27)
        Me.Button3.TabIndex = 33
        Me.Button3.Text = "Play"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button15
        '
        Me.Button15.BackColor = System.Drawing.Color.Transparent
        Me.Button15.Location = New System.Drawing.Point(434, 503)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(69, 27)
        Me.Button15.TabIndex = 34
        Me.Button15.Text = "Stop"
        Me.Button15.UseVisualStyleBackColor = False
        '
        'Button18
        '
        Me.Button18.BackColor = System.Drawing.Color.Transparent
        Me.Button18.Location = New System.Drawing.Point(506, 503)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(69, 27)
        Me.Button18.TabIndex = 35
        Me.Button18.Text = "Next"
        Me.Button18.UseVisualStyleBackColor = False
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.Color.Transparent
        Me.Button10.Location = New System.Drawing.Point(589, 492)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(114, 23)
        Me.Button10.TabIndex = 36
        Me.Button10.Text = "Save as Playlist"
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.Transparent
        Me.Button9.Location = New System.Drawing.Point(707, 492)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(69, 23)
        Me.Button9.TabIndex = 37
        Me.Button9.Text = "Clear List"
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 525)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(270, 15)
        Me.Label8.TabIndex = 38
        Me.Label8.Text = "Keys: Enter play, S stop, N next, P previous"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(830, 545)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.selectall)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.playlist)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.shuffle)
        Me.Controls.Add(Me.repeatall)
        Me.Controls.Add(Me.repeatone)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.output)
        Me.Controls.Add(Me.showcmd)
        Me.Controls.Add(Me.usewasapi)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.splitcue)
        Me.Controls.Add(Me.tomp3)
        Me.Controls.Add(Me.toflac)
        Me.Controls.Add(Me.towav)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.cdinfo)
        Me.Controls.Add(Me.driveletter)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Form1"
        Me.Text = "PurePlayer"
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
