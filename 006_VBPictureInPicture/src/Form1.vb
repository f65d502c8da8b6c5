''' <summary>
''' The form puts two pictures into one video control. Index 0 is the stream that the designer adds
''' with the full area (0, 0, 1, 1). Index 1 exists only after Open Stream 1 has added it.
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

    ''' <summary>
    ''' Stream 0 always exists because the designer adds it, so an OK result only has to replace its
    ''' source.
    ''' </summary>
    Private Sub MenuOpenStream0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpenStream0.Click
        ' Create a dialog
        Dim Dialog As New Syralia.VideoCogStreamEditorDlg()

        ' Show it
        Dim DialogResult As DialogResult = Dialog.ShowDialog()

        ' Give the URL to the stream (which will play automatically if streams are added).
        If DialogResult = DialogResult.OK Then
            ' The text typed or picked in the dialog's device combo becomes the source, with no
            ' check.
            VideoCogControl1.Streams(0).Source = Dialog.DeviceCombo.Text
        End If
        Dialog.Dispose()
    End Sub

    ''' <summary>
    ''' The second stream is created on first use and has its source replaced after that.
    ''' </summary>
    Private Sub MenuOpenStream1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpenStream1.Click
        ' Create a dialog
        Dim Dialog As New Syralia.VideoCogStreamEditorDlg()

        ' Show it
        Dim DialogResult As DialogResult = Dialog.ShowDialog()

        ' Give the URL to the stream (which will play automatically if streams are added).
        Dim DeviceUrl As String
        ' Cancel leaves DeviceUrl as Nothing, which VB string comparison treats as equal to "", so
        ' neither branch below runs.
        If DialogResult = DialogResult.OK Then
            DeviceUrl = Dialog.DeviceCombo.Text
        End If
        If DeviceUrl <> "" Then
            ' A count of 1 means only the designer's stream is present, so AddStream creates the
            ' stream at index 1.
            If VideoCogControl1.Streams.Count = 1 Then
                Dim StreamIndex As Integer = VideoCogControl1.AddStream(DeviceUrl)
            Else
                VideoCogControl1.Streams(1).Source = DeviceUrl
            End If
        End If
        Dialog.Dispose()
    End Sub

    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Play, Stop and Rewind are sent to the whole control, never to a single stream.
    ''' </summary>
    Private Sub MenuPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPlay.Click
        Dim RetVal As Boolean = VideoCogControl1.Play()
    End Sub

    Private Sub MenuStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStop.Click
        Dim RetVal As Boolean = VideoCogControl1.Stop()
    End Sub

    Private Sub MenuRewind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuRewind.Click
        Dim RetVal As Boolean = VideoCogControl1.Rewind()
    End Sub

    ''' <summary>
    ''' Every slider runs from 0 to 100, and "/" returns a Double, so a value of 25 sets Left to
    ''' 0.25 of the viewing area.
    ''' </summary>
    Private Sub TrackBarLeft0_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarLeft0.Scroll
        VideoCogControl1.Streams(0).Left = TrackBarLeft0.Value / 100
    End Sub

    Private Sub TrackBarTop0_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarTop0.Scroll
        VideoCogControl1.Streams(0).Top = TrackBarTop0.Value / 100
    End Sub

    Private Sub TrackBarWidth0_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarWidth0.Scroll
        VideoCogControl1.Streams(0).Width = TrackBarWidth0.Value / 100
    End Sub

    Private Sub TrackBarHeight0_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarHeight0.Scroll
        VideoCogControl1.Streams(0).Height = TrackBarHeight0.Value / 100
    End Sub

    ''' <summary>
    ''' The stream 1 sliders index Streams(1), so they do nothing until Open Stream 1 has added that
    ''' stream.
    ''' </summary>
    Private Sub TrackBarLeft1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarLeft1.Scroll
        If VideoCogControl1.Streams.Count > 1 Then VideoCogControl1.Streams(1).Left = TrackBarLeft1.Value / 100
    End Sub

    Private Sub TrackBarTop1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarTop1.Scroll
        If VideoCogControl1.Streams.Count > 1 Then VideoCogControl1.Streams(1).Top = TrackBarTop1.Value / 100
    End Sub

    Private Sub TrackBarWidth1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarWidth1.Scroll
        If VideoCogControl1.Streams.Count > 1 Then VideoCogControl1.Streams(1).Width = TrackBarWidth1.Value / 100
    End Sub

    Private Sub TrackBarHeight1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarHeight1.Scroll
        If VideoCogControl1.Streams.Count > 1 Then VideoCogControl1.Streams(1).Height = TrackBarHeight1.Value / 100
    End Sub

End Class
