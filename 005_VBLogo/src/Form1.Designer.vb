Partial Class Form1
    Inherits System.Windows.Forms.Form

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents VideoCogControl1 As Syralia.VideoCogControl

    'Required by the Windows Form Designer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim VideoCogStream1 As Syralia.VideoCogStream = New Syralia.VideoCogStream
        Me.VideoCogControl1 = New Syralia.VideoCogControl
        Me.SuspendLayout()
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
        Me.VideoCogControl1.Size = New System.Drawing.Size(352, 264)
        VideoCogStream1.GrabberEnabled = False
        VideoCogStream1.Height = 1.0F
        VideoCogStream1.Left = 0.0F
        VideoCogStream1.Top = 0.0F
        VideoCogStream1.Width = 1.0F
        Me.VideoCogControl1.Streams.Add(VideoCogStream1)
        Me.VideoCogControl1.TabIndex = 0
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(384, 296)
        Me.Controls.Add(Me.VideoCogControl1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
