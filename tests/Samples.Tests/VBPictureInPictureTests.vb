''' <summary>
''' Opens streams through the form's File menu with the dialog answered in advance, then moves the
''' second stream with the sliders. With playback stopped, it compares pixels of both streams in the
''' painted picture.
''' </summary>
Public Class VBPictureInPictureTests
    Private Shared Sub Scroll(ByVal bar As TrackBar, ByVal value As Integer)
        bar.Value = value
        ' Setting Value raises ValueChanged but not Scroll, which a TrackBar raises only for user
        ' moves, so the protected OnScroll is invoked through reflection.
        GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bar, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub StreamsOpenFromTheDialogAndSlidersMoveThem()
        EnterMedia()
        Using form As New VBPictureInPicture.Form1()
            form.Show()
            Dim video As VideoCogControl = CType(form.Controls.Find("VideoCogControl1", True)(0), VideoCogControl)
            Dim file As MenuItem = form.Menu.MenuItems(0)
            Dim clip As String = Path.GetFullPath("skiing.avi")

            ' Answer must be queued before the click, because PerformClick blocks in the modal
            ' dialog until the timer presses its button; Cancel here leaves one stream.
            Answer(clip, "Cancel")
            file.MenuItems(1).PerformClick()
            Assert.Equal(1, video.Streams.Count)
            Scroll(CType(form.Controls.Find("TrackBarLeft1", True)(0), TrackBar), 30)
            Answer(clip, "OK")
            ' The first File item replaces the source of stream 0 rather than adding a stream.
            file.MenuItems(0).PerformClick()
            Assert.Equal(clip, video.Streams(0).Source)
            Answer(clip, "OK")
            file.MenuItems(1).PerformClick()
            ' A second path, different from clip, so that the new stream can be told apart by its
            ' Source.
            Answer(Path.GetFullPath("C:\skiing.avi"), "OK")
            file.MenuItems(1).PerformClick()
            Assert.Equal(2, video.Streams.Count)
            Assert.Equal(Path.GetFullPath("C:\skiing.avi"), video.Streams(1).Source)

            ' Stream 1 moved into the right half over stream 0, both stopped at the first frame:
            ' frame column x shows at x * w / 320 in stream 0 and at (w + x * w / 320) / 2 in stream 1.
            Scroll(CType(form.Controls.Find("TrackBarLeft1", True)(0), TrackBar), 50)
            Scroll(CType(form.Controls.Find("TrackBarWidth1", True)(0), TrackBar), 50)
            ' Each slider value of 50 is read back as the fraction 0.5.
            Assert.Equal(0.5F, video.Streams(1).Left)
            Assert.Equal(0.5F, video.Streams(1).Width)
            form.Menu.MenuItems(1).MenuItems(1).PerformClick()
            Assert.False(video.Playing)
            Dim shown As Bitmap = Picture(video)
            Dim w As Integer = shown.Width, y As Integer = shown.Height \ 2
            For Each x As Integer In New Integer() {64, 128, 150}
                ' With w = 320 and x = 64, stream 0 is read at column 64 and stream 1 at (320 +
                ' 64) \ 2 = 192.
                Assert.Equal(shown.GetPixel(x * w \ 320, y), shown.GetPixel((w + x * w \ 320) \ 2, y))
            Next
            ' Two different frame columns must differ, so a uniform picture cannot pass the
            ' equality checks.
            Assert.NotEqual(shown.GetPixel(64 * w \ 320, y), shown.GetPixel(128 * w \ 320, y))
        End Using
    End Sub
End Class
