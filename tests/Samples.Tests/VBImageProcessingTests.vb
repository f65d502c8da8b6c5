''' <summary>
''' Plays a clip in the image-processing form, checks that the picture box gets a fresh image as
''' frames arrive, then pauses and checks fixed black pixels in row 50 and that row 230 matches the
''' video control's own painting.
''' </summary>
Public Class VBImageProcessingTests
    <Fact>
    Public Sub PictureBoxShowsEachFrameUprightWithTheTriangle()
        EnterMedia()
        Using form As New VBImageProcessing.Form1()
            form.Show()
            Pump(300)
            Dim video As VideoCogControl = CType(form.Controls.Find("VideoCogControl1", True)(0), VideoCogControl)
            Dim box As PictureBox = CType(form.Controls.Find("PictureBox1", True)(0), PictureBox)
            Dim earlier As Image = box.Image
            Assert.NotNull(earlier)
            Pump(300)
            ' NotSame compares references, so this passes only if a different Image object was
            ' assigned during the second 300 ms.
            Assert.NotSame(earlier, box.Image)
            video.Pause()
            Pump(100)
            Dim frame As Bitmap = CType(box.Image, Bitmap)
            For Each x As Integer In New Integer() {25, 50, 75}
                Assert.Equal(Color.Black.ToArgb(), frame.GetPixel(x, 50).ToArgb())
            Next
            ' Below the text and the triangle, the picture box shows what the video shows.
            Dim shown As Bitmap = Picture(video)
            For Each x As Integer In New Integer() {20, 140, 300}
                ' Frame coordinates are scaled to the control's size: on a 640 by 480 control, x =
                ' 140 reads pixel (280, 460).
                Assert.Equal(shown.GetPixel(x * shown.Width \ 320, 230 * shown.Height \ 240), frame.GetPixel(x, 230))
            Next
        End Using
    End Sub
End Class
