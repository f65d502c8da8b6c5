''' <summary>
''' Form1 hosts the video control, wires the logo stamp into each decoded frame on Load, and
''' restarts playback when the video is clicked.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Application.Run blocks, pumping window messages until this form closes.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New Form1())
    End Sub

    ''' <summary>
    ''' InitializeComponent creates VideoCogControl1, so it must run before Form1_Load touches that
    ''' control.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub


    ' ---------------------------------------------
    ' Callback Frame FX
    ' ---------------------------------------------
    ' Demonstrates how to catch videos frames and
    ' apply a transform on them before rendering
    ' them (usefull for effects, analysis, etc)
    ' --------------------------------------------- 

    ' Declare transform that applies on the frame
    Private SimplTGA As New Syralia.MSimplTGA()

    ' Attach a callback to the VideoCogControl
    Public Sub FrameCallback(ByVal SampleTime As Double, ByVal buffer As IntPtr, ByVal BufferSize As Integer, ByVal Width As Integer, ByVal Height As Integer)
        ' Apply image transform to the buffer
        SimplTGA.Apply(buffer, Width, Height)
    End Sub

    ''' <summary>
    ''' The logo file name is relative, so it resolves against the process's working directory; the
    ''' callback is attached last, after the source and grabber are set up.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Initialize SimplTGA
        SimplTGA.Filename = "logo.tga"

        ' Set the video source (first stream) of the VideoCogControl
        VideoCogControl1.Streams(0).SetSource("c:\\skiing.avi")

        ' Enable the grabber
        VideoCogControl1.Streams(0).GrabberEnabled = True

        ' Attach the callback to the VideoCogControl
        VideoCogControl1.SetFrameCallback(AddressOf Me.FrameCallback)

    End Sub

    ''' <summary>
    ''' Any mouse button triggers this; Rewind comes first so Play always restarts from the
    ''' beginning.
    ''' </summary>
    Private Sub VideoCogControl1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VideoCogControl1.MouseDown

        ' Rewind media
        VideoCogControl1.Rewind()

        ' Play media
        VideoCogControl1.Play()

    End Sub

End Class
