Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents VideoCogControl1 As Syralia.VideoCogControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpenStream0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpenStream1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPlay As System.Windows.Forms.MenuItem
    Friend WithEvents MenuStop As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRewind As System.Windows.Forms.MenuItem
    Friend WithEvents TrackBarHeight0 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBarWidth0 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBarTop0 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBarLeft0 As System.Windows.Forms.TrackBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TrackBarHeight1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TrackBarWidth1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TrackBarTop1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TrackBarLeft1 As System.Windows.Forms.TrackBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim VideoCogStream3 As New Syralia.VideoCogStream()
        Me.VideoCogControl1 = New Syralia.VideoCogControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TrackBarHeight0 = New System.Windows.Forms.TrackBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TrackBarWidth0 = New System.Windows.Forms.TrackBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TrackBarTop0 = New System.Windows.Forms.TrackBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TrackBarLeft0 = New System.Windows.Forms.TrackBar()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuOpenStream0 = New System.Windows.Forms.MenuItem()
        Me.MenuOpenStream1 = New System.Windows.Forms.MenuItem()
        Me.MenuExit = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuPlay = New System.Windows.Forms.MenuItem()
        Me.MenuStop = New System.Windows.Forms.MenuItem()
        Me.MenuRewind = New System.Windows.Forms.MenuItem()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TrackBarHeight1 = New System.Windows.Forms.TrackBar()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TrackBarWidth1 = New System.Windows.Forms.TrackBar()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TrackBarTop1 = New System.Windows.Forms.TrackBar()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TrackBarLeft1 = New System.Windows.Forms.TrackBar()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TrackBarHeight0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarWidth0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarTop0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarLeft0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TrackBarHeight1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarWidth1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarTop1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarLeft1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VideoCogControl1
        '
        Me.VideoCogControl1.BackColor = System.Drawing.SystemColors.Control
        Me.VideoCogControl1.DesignPreview = False
        Me.VideoCogControl1.Fullscreen = False
        Me.VideoCogControl1.Location = New System.Drawing.Point(8, 8)
        Me.VideoCogControl1.Mute = False
        Me.VideoCogControl1.Name = "VideoCogControl1"
        Me.VideoCogControl1.OutputFile = Nothing
        Me.VideoCogControl1.Playing = False
        Me.VideoCogControl1.Recording = False
        Me.VideoCogControl1.Size = New System.Drawing.Size(740, 480)
        VideoCogStream3.GrabberEnabled = False
        VideoCogStream3.Height = 1!
        VideoCogStream3.Left = 0!
        VideoCogStream3.Source = Nothing
        VideoCogStream3.Top = 0!
        VideoCogStream3.Width = 1!
        Me.VideoCogControl1.Streams.Add(VideoCogStream3)
        Me.VideoCogControl1.TabIndex = 0
        Me.VideoCogControl1.VideoRenderer = "VMR9"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TrackBarHeight0)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TrackBarWidth0)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TrackBarTop0)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TrackBarLeft0)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 496)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(360, 112)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(184, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Height"
        '
        'TrackBarHeight0
        '
        Me.TrackBarHeight0.AutoSize = False
        Me.TrackBarHeight0.Location = New System.Drawing.Point(224, 64)
        Me.TrackBarHeight0.Maximum = 100
        Me.TrackBarHeight0.Name = "TrackBarHeight0"
        Me.TrackBarHeight0.Size = New System.Drawing.Size(112, 32)
        Me.TrackBarHeight0.TabIndex = 6
        Me.TrackBarHeight0.TickFrequency = 10
        Me.TrackBarHeight0.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(184, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Width"
        '
        'TrackBarWidth0
        '
        Me.TrackBarWidth0.AutoSize = False
        Me.TrackBarWidth0.Location = New System.Drawing.Point(224, 24)
        Me.TrackBarWidth0.Maximum = 100
        Me.TrackBarWidth0.Name = "TrackBarWidth0"
        Me.TrackBarWidth0.Size = New System.Drawing.Size(112, 32)
        Me.TrackBarWidth0.TabIndex = 4
        Me.TrackBarWidth0.TickFrequency = 10
        Me.TrackBarWidth0.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Top"
        '
        'TrackBarTop0
        '
        Me.TrackBarTop0.AutoSize = False
        Me.TrackBarTop0.Location = New System.Drawing.Point(48, 64)
        Me.TrackBarTop0.Maximum = 100
        Me.TrackBarTop0.Name = "TrackBarTop0"
        Me.TrackBarTop0.Size = New System.Drawing.Size(112, 32)
        Me.TrackBarTop0.TabIndex = 2
        Me.TrackBarTop0.TickFrequency = 10
        Me.TrackBarTop0.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Left"
        '
        'TrackBarLeft0
        '
        Me.TrackBarLeft0.AutoSize = False
        Me.TrackBarLeft0.Location = New System.Drawing.Point(48, 24)
        Me.TrackBarLeft0.Maximum = 100
        Me.TrackBarLeft0.Name = "TrackBarLeft0"
        Me.TrackBarLeft0.Size = New System.Drawing.Size(112, 32)
        Me.TrackBarLeft0.TabIndex = 0
        Me.TrackBarLeft0.TickFrequency = 10
        Me.TrackBarLeft0.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TrackBarHeight1)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.TrackBarWidth1)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.TrackBarTop1)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.TrackBarLeft1)
        Me.GroupBox2.Location = New System.Drawing.Point(392, 496)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(360, 112)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpenStream0, Me.MenuOpenStream1, Me.MenuExit})
        Me.MenuItem1.Text = "&File"
        '
        'MenuOpenStream0
        '
        Me.MenuOpenStream0.Index = 0
        Me.MenuOpenStream0.Text = "Open Stream 0..."
        '
        'MenuOpenStream1
        '
        Me.MenuOpenStream1.Index = 1
        Me.MenuOpenStream1.Text = "Open Stream 1..."
        '
        'MenuExit
        '
        Me.MenuExit.Index = 2
        Me.MenuExit.Text = "E&xit"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuPlay, Me.MenuStop, Me.MenuRewind})
        Me.MenuItem2.Text = "&View"
        '
        'MenuPlay
        '
        Me.MenuPlay.Index = 0
        Me.MenuPlay.Text = "&Play"
        '
        'MenuStop
        '
        Me.MenuStop.Index = 1
        Me.MenuStop.Text = "&Stop"
        '
        'MenuRewind
        '
        Me.MenuRewind.Index = 2
        Me.MenuRewind.Text = "&Rewind"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(188, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Height"
        '
        'TrackBarHeight1
        '
        Me.TrackBarHeight1.AutoSize = False
        Me.TrackBarHeight1.Location = New System.Drawing.Point(228, 64)
        Me.TrackBarHeight1.Maximum = 100
        Me.TrackBarHeight1.Name = "TrackBarHeight1"
        Me.TrackBarHeight1.Size = New System.Drawing.Size(112, 32)
        Me.TrackBarHeight1.TabIndex = 14
        Me.TrackBarHeight1.TickFrequency = 10
        Me.TrackBarHeight1.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(188, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 16)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Width"
        '
        'TrackBarWidth1
        '
        Me.TrackBarWidth1.AutoSize = False
        Me.TrackBarWidth1.Location = New System.Drawing.Point(228, 24)
        Me.TrackBarWidth1.Maximum = 100
        Me.TrackBarWidth1.Name = "TrackBarWidth1"
        Me.TrackBarWidth1.Size = New System.Drawing.Size(112, 32)
        Me.TrackBarWidth1.TabIndex = 12
        Me.TrackBarWidth1.TickFrequency = 10
        Me.TrackBarWidth1.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(20, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 16)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Top"
        '
        'TrackBarTop1
        '
        Me.TrackBarTop1.AutoSize = False
        Me.TrackBarTop1.Location = New System.Drawing.Point(52, 64)
        Me.TrackBarTop1.Maximum = 100
        Me.TrackBarTop1.Name = "TrackBarTop1"
        Me.TrackBarTop1.Size = New System.Drawing.Size(112, 32)
        Me.TrackBarTop1.TabIndex = 10
        Me.TrackBarTop1.TickFrequency = 10
        Me.TrackBarTop1.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(20, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 16)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Left"
        '
        'TrackBarLeft1
        '
        Me.TrackBarLeft1.AutoSize = False
        Me.TrackBarLeft1.Location = New System.Drawing.Point(52, 24)
        Me.TrackBarLeft1.Maximum = 100
        Me.TrackBarLeft1.Name = "TrackBarLeft1"
        Me.TrackBarLeft1.Size = New System.Drawing.Size(112, 32)
        Me.TrackBarLeft1.TabIndex = 8
        Me.TrackBarLeft1.TickFrequency = 10
        Me.TrackBarLeft1.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(760, 621)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.VideoCogControl1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.TrackBarHeight0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarWidth0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarTop0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarLeft0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.TrackBarHeight1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarWidth1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarTop1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarLeft1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
