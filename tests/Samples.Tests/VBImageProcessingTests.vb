Public Class VBImageProcessingTests
    <Fact(Skip:="libgdiplus 6.1 takes a Format24bppRgb Bitmap on a caller's buffer for 32 bits a pixel, so FrameCallback can't draw on it here")>
    Public Sub PictureBoxShowsEachFrameUpright()
        EnterMedia()
        Using form As New VBImageProcessing.Form1()
            form.Show()
            Pump(500)
            Dim video As VideoCogControl = CType(form.Controls.Find("VideoCogControl1", True)(0), VideoCogControl)
            Dim box As PictureBox = CType(form.Controls.Find("PictureBox1", True)(0), PictureBox)
            video.Pause()
            Pump(100)
            ' Below the text and the triangle, the picture box shows what the video shows.
            Dim frame As Bitmap = CType(box.Image, Bitmap)
            Dim shown As Bitmap = Picture(video)
            For Each x As Integer In New Integer() {40, 160, 280}
                Assert.Equal(shown.GetPixel(x * shown.Width \ 320, 200 * shown.Height \ 240), frame.GetPixel(x, 200))
            Next
        End Using
    End Sub
End Class
