Imports Syralia

''' <summary>
''' Form that pairs the player with a picture box; Load turns frame grabbing on and registers
''' FrameCallback, so every played frame is redrawn into PictureBox1.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    ' This callback is called each frame.  To toggle it on and off, set
    ' VideoCogControl1.Streams(0).GrabberEnabled to True or False respectively.

    Public Sub FrameCallback(ByVal SampleTime As Double, _
      ByVal buffer As IntPtr, ByVal BufferSize As Integer, ByVal Width As Integer, _
      ByVal Height As Integer)
        ' A 24-bit pixel takes three bytes, so a 320-pixel-wide frame gives a stride of 960 bytes.
        Dim bytesInLine As Integer = 3 * Width

        'Create a Bitmap from the raw buffer
        Dim m_bmp As New Bitmap(Width, Height, bytesInLine, Imaging.PixelFormat.Format24bppRgb, buffer)

        ' Alter the new bitmap as you see fit
        Dim rect As New System.Drawing.Rectangle(1, 1, Width, Height)
        ' Flipping vertically shows the frame upright, and everything drawn afterwards uses
        ' top-down coordinates.
        m_bmp.RotateFlip(RotateFlipType.RotateNoneFlipY)


        Dim Img As Graphics
        Img = Graphics.FromImage(m_bmp)


        Dim Fnt As New Font("Arial", 10)
        Dim SBrush As New SolidBrush(Color.Black)
        Dim txtMessage As String
        ' The frame's sample time is written at the top-left corner.
        txtMessage = SampleTime.ToString()

        Img.DrawString(txtMessage, Fnt, SBrush, 0, 0)

        ' Draw the triangle 

        Dim myPen As New Pen(System.Drawing.Color.Black, 3)
        'Y Coordinates are reversed using VB drawing functions
        Dim P1 As New Point(50, 10)
        Dim P2 As New Point(25, 50)
        Dim P3 As New Point(75, 50)

        ' Apex at (50,10) and base from (25,50) to (75,50) give a triangle 50 pixels wide and 40
        ' tall.
        Dim points As Point() = New Point(2) {P1, P2, P3}

        Img.DrawPolygon(myPen, points)

        ' m_bmp draws on the grabber's buffer, which is reused after the method returns, so
        ' PictureBox1 gets a copy with its own pixels, and the frame it showed before is disposed.
        Dim OldImage As Image = PictureBox1.Image
        PictureBox1.Image = New Bitmap(m_bmp)
        If OldImage IsNot Nothing Then OldImage.Dispose()

        Img.Dispose()
        m_bmp.Dispose()
        Fnt.Dispose()
        SBrush.Dispose()
        myPen.Dispose()

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set it up
        VideoCogControl1.Streams(0).GrabberEnabled = True
        'Register the callback
        VideoCogControl1.SetFrameCallback(AddressOf Me.FrameCallback)

    End Sub

    ''' <summary>
    ''' Any mouse button press on the player restarts the clip from the beginning.
    ''' </summary>
    Private Sub VideoCogControl1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VideoCogControl1.MouseDown
        VideoCogControl1.Rewind()
        VideoCogControl1.Play()

    End Sub
End Class
