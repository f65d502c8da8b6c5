''' <summary>
''' Shows the logo form, pauses its 320 by 240 video and compares the lower-left 96 by 64 pixels
''' with the logo blended onto an all-black buffer.
''' </summary>
Public Class VBLogoTests
    <Fact>
    Public Sub ShownFramesCarryTheLogoAtTheLowerLeft()
        EnterMedia()
        Using form As New VBLogo.Form1()
            form.Show()
            Dim video As VideoCogControl = CType(form.Controls(0), VideoCogControl)
            ' At 320 by 240 each painted pixel lines up with one buffer pixel.
            video.Size = New Size(320, 240)
            Pump(500)
            Assert.True(video.Playing)
            video.Pause()
            Dim shown As Bitmap = Picture(video)
            ' The same logo over a black frame: over any pixel the blend differs by at most 1.
            Dim expected(320 * 240 * 3 - 1) As Byte
            ' Pinning stops the garbage collector moving the array while Apply writes through its
            ' raw address.
            Dim pinned As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(expected, Runtime.InteropServices.GCHandleType.Pinned)
            Dim logo As New MSimplTGA()
            logo.Filename = "logo.tga"
            logo.Apply(pinned.AddrOfPinnedObject(), 320, 240)
            pinned.Free()
            For y As Integer = 0 To 63
                For x As Integer = 0 To 95
                    ' Buffer row y is compared with screen row 239 - y, so buffer rows run
                    ' bottom-up: y = 0, x = 0 checks screen pixel (0, 239).
                    Dim pixel As Color = shown.GetPixel(x, 239 - y)
                    ' Three bytes per pixel in B, G, R order, 960 bytes per row.
                    Dim i As Integer = (y * 320 + x) * 3
                    Assert.InRange(pixel.B - expected(i), -1, 1)
                    Assert.InRange(pixel.G - expected(i + 1), -1, 1)
                    Assert.InRange(pixel.R - expected(i + 2), -1, 1)
                Next
            Next
        End Using
    End Sub
End Class
