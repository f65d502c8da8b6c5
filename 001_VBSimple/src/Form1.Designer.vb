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
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonStepBack As System.Windows.Forms.Button
    Friend WithEvents ButtonPlay As System.Windows.Forms.Button
    Friend WithEvents ButtonPause As System.Windows.Forms.Button
    Friend WithEvents ButtonStop As System.Windows.Forms.Button
    Friend WithEvents ButtonStepForward As System.Windows.Forms.Button
    Friend WithEvents ButtonFastForward As System.Windows.Forms.Button
    Friend WithEvents ButtonRewind As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpen As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Dim ctl As Syralia.VideoCogStream = New Syralia.VideoCogStream
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ButtonStepBack = New System.Windows.Forms.Button
        Me.ButtonPlay = New System.Windows.Forms.Button
        Me.ButtonPause = New System.Windows.Forms.Button
        Me.ButtonStop = New System.Windows.Forms.Button
        Me.ButtonStepForward = New System.Windows.Forms.Button
        Me.ButtonFastForward = New System.Windows.Forms.Button
        Me.ButtonRewind = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuOpen = New System.Windows.Forms.MenuItem
        Me.VideoCogControl1 = New Syralia.VideoCogControl
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonStepBack)
        Me.Panel1.Controls.Add(Me.ButtonPlay)
        Me.Panel1.Controls.Add(Me.ButtonPause)
        Me.Panel1.Controls.Add(Me.ButtonStop)
        Me.Panel1.Controls.Add(Me.ButtonStepForward)
        Me.Panel1.Controls.Add(Me.ButtonFastForward)
        Me.Panel1.Controls.Add(Me.ButtonRewind)
        Me.Panel1.Enabled = False
        Me.Panel1.Location = New System.Drawing.Point(10, 203)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(288, 55)
        Me.Panel1.TabIndex = 8
        '
        'ButtonStepBack
        '
        Me.ButtonStepBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonStepBack.Image = CType(resources.GetObject("ButtonStepBack.Image"), System.Drawing.Image)
        Me.ButtonStepBack.Location = New System.Drawing.Point(48, 9)
        Me.ButtonStepBack.Name = "ButtonStepBack"
        Me.ButtonStepBack.Size = New System.Drawing.Size(38, 37)
        Me.ButtonStepBack.TabIndex = 14
        '
        'ButtonPlay
        '
        Me.ButtonPlay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonPlay.Image = CType(resources.GetObject("ButtonPlay.Image"), System.Drawing.Image)
        Me.ButtonPlay.Location = New System.Drawing.Point(86, 9)
        Me.ButtonPlay.Name = "ButtonPlay"
        Me.ButtonPlay.Size = New System.Drawing.Size(39, 37)
        Me.ButtonPlay.TabIndex = 13
        '
        'ButtonPause
        '
        Me.ButtonPause.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonPause.Image = CType(resources.GetObject("ButtonPause.Image"), System.Drawing.Image)
        Me.ButtonPause.Location = New System.Drawing.Point(125, 9)
        Me.ButtonPause.Name = "ButtonPause"
        Me.ButtonPause.Size = New System.Drawing.Size(38, 37)
        Me.ButtonPause.TabIndex = 12
        '
        'ButtonStop
        '
        Me.ButtonStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonStop.Image = CType(resources.GetObject("ButtonStop.Image"), System.Drawing.Image)
        Me.ButtonStop.Location = New System.Drawing.Point(163, 9)
        Me.ButtonStop.Name = "ButtonStop"
        Me.ButtonStop.Size = New System.Drawing.Size(39, 37)
        Me.ButtonStop.TabIndex = 11
        '
        'ButtonStepForward
        '
        Me.ButtonStepForward.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonStepForward.Image = CType(resources.GetObject("ButtonStepForward.Image"), System.Drawing.Image)
        Me.ButtonStepForward.Location = New System.Drawing.Point(202, 9)
        Me.ButtonStepForward.Name = "ButtonStepForward"
        Me.ButtonStepForward.Size = New System.Drawing.Size(38, 37)
        Me.ButtonStepForward.TabIndex = 10
        '
        'ButtonFastForward
        '
        Me.ButtonFastForward.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonFastForward.Image = CType(resources.GetObject("ButtonFastForward.Image"), System.Drawing.Image)
        Me.ButtonFastForward.Location = New System.Drawing.Point(240, 9)
        Me.ButtonFastForward.Name = "ButtonFastForward"
        Me.ButtonFastForward.Size = New System.Drawing.Size(38, 37)
        Me.ButtonFastForward.TabIndex = 9
        '
        'ButtonRewind
        '
        Me.ButtonRewind.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRewind.Image = CType(resources.GetObject("ButtonRewind.Image"), System.Drawing.Image)
        Me.ButtonRewind.Location = New System.Drawing.Point(10, 9)
        Me.ButtonRewind.Name = "ButtonRewind"
        Me.ButtonRewind.Size = New System.Drawing.Size(38, 37)
        Me.ButtonRewind.TabIndex = 8
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpen})
        Me.MenuItem1.Text = "File"
        '
        'MenuOpen
        '
        Me.MenuOpen.Index = 0
        Me.MenuOpen.Text = "Open"
        '
        'VideoCogControl1
        '
        Me.VideoCogControl1.BackColor = System.Drawing.SystemColors.Control
        Me.VideoCogControl1.Debug = False
        Me.VideoCogControl1.DesignPreview = False
        Me.VideoCogControl1.Fullscreen = False
        Me.VideoCogControl1.Location = New System.Drawing.Point(16, 16)
        Me.VideoCogControl1.Mute = False
        Me.VideoCogControl1.Name = "VideoCogControl1"
        Me.VideoCogControl1.OutputFile = Nothing
        Me.VideoCogControl1.Playing = False
        Me.VideoCogControl1.Recording = False
        Me.VideoCogControl1.Size = New System.Drawing.Size(288, 184)
        '
        'ctl
        '
        ctl.GrabberEnabled = False
        ctl.Height = 1.0!
        ctl.Left = 0.0!
        ctl.Top = 0.0!
        ctl.Width = 1.0!
        Me.VideoCogControl1.Streams.Add(ctl)
        Me.VideoCogControl1.TabIndex = 9
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(314, 271)
        Me.Controls.Add(Me.VideoCogControl1)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "VBSimple"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents VideoCogControl1 As Syralia.VideoCogControl

End Class
