Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents VideoCogControl1 As Syralia.VideoCogControl
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim VideoCogStream1 As Syralia.VideoCogStream = New Syralia.VideoCogStream
        Me.VideoCogControl1 = New Syralia.VideoCogControl
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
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
        Me.VideoCogControl1.Size = New System.Drawing.Size(320, 240)
        VideoCogStream1.GrabberEnabled = False
        VideoCogStream1.Height = 1.0F
        VideoCogStream1.Left = 0.0F
        VideoCogStream1.Source = "C:\skiing.avi"
        VideoCogStream1.Top = 0.0F
        VideoCogStream1.Width = 1.0F
        Me.VideoCogControl1.Streams.Add(VideoCogStream1)
        Me.VideoCogControl1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(384, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(320, 240)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(712, 253)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.VideoCogControl1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
