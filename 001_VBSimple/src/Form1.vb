Imports Syralia

''' <summary>
''' Partial class: the designer half builds the controls and the single video stream, and this half
''' maps each button to one VideoCogControl1 call.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ButtonPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPlay.Click
        VideoCogControl1.Play()
    End Sub

    Private Sub ButtonRewind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRewind.Click
        VideoCogControl1.Rewind()
    End Sub

    Private Sub ButtonStepBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStepBack.Click
        VideoCogControl1.StepBackward(1)
    End Sub

    Private Sub ButtonPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPause.Click
        VideoCogControl1.Pause()
    End Sub

    Private Sub ButtonStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStop.Click
        VideoCogControl1.Stop()
    End Sub

    Private Sub ButtonStepForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStepForward.Click
        VideoCogControl1.StepForward(1)
    End Sub

    Private Sub ButtonFastForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFastForward.Click
        VideoCogControl1.FastForward()
    End Sub

    Private Sub MenuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpen.Click
        ' If the dialog is cancelled or closed, the current source and Panel1's state stay as they
        ' were.
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Return
        ' Disabling Panel1 keeps the buttons from firing while the source is set. If the
        ' assignment throws, the panel stays disabled.
        Me.Panel1.Enabled = False
        ' Index 0 is the only stream that InitializeComponent adds to Streams.
        VideoCogControl1.Streams(0).Source = OpenFileDialog1.FileName
        ' Enabling Panel1 turns on every child button, which the designer starts disabled.
        Me.Panel1.Enabled = True
    End Sub
End Class
